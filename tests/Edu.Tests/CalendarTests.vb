Imports System.IO
Imports System.Data
Imports Microsoft.Win32
Imports DevExpress.WindowsMailClient.Win
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.Haksa
Imports DevExpress.WindowsMailClient.Win.Modules.Hangsa
Imports DevExpress.WindowsMailClient.Win.Modules.Sijeong
Imports DevExpress.WindowsMailClient.Win.Modules.Sisubaedang
Imports DevExpress.WindowsMailClient.Win.Services
Imports FarPoint.Win.Spread

''' <summary>학사·공휴일·행사 겹침·시정표·시간배당 — 프로그램의 클래스 그대로.</summary>
Public Class CalendarTests

    ' 2027학년도 학사: 시업 3.2 · 여름방학 7.16 · 2학기 8.18 · 겨울방학/종업 2028.1.6 (화면의 기본 초안과 같다)
    Private Shared ReadOnly 학사 As New 학사일정입력 With {
        .시업식 = #3/2/2027#, .입학식 = #3/2/2027#, .여름방학식 = #7/16/2027#, .여름개학식 = #8/18/2027#,
        .이학기시작일 = #8/18/2027#, .겨울방학식 = #1/6/2028#, .졸업식 = #1/6/2028#, .종업식 = #1/6/2028#}

    ''' <summary>표 하나를 잠시 바꿔 두고, 끝나면 처음 것으로 되돌린다.</summary>
    Private Shared Sub 잠시(읽기 As Func(Of DataTable), 쓰기 As Action(Of DataTable), 일 As Action)
        ' The table is read before the work runs, so the value captured here is the one that gets
        ' written back afterwards.
        Dim 처음 = 읽기()
        ' Finally writes the first copy back even when an assertion in the work throws. Nested
        ' calls restore in reverse order: the inner table first, the outer one last.
        Try : 일() : Finally : 쓰기(처음) : End Try
    End Sub

    ''' <summary>
    ''' Seeds the grade-0 holiday table and the academic schedule. Every row is stored as yyyy.MM.dd
    ''' text, and the weekday column is left empty.
    ''' </summary>
    Private Shared Sub 달력넣기()
        ' Columns are named in one comma-separated string for the shared Table helper. Each
        ' holiday row gets grade "0" and the holiday name from the tuple's second item.
        Dim 공 = Table("학년,날짜,요일,휴일명,비고")
        For Each h In HolidayCalc.학년도공휴일(2027)
            공.Rows.Add("0", h.Item1.ToString("yyyy.MM.dd"), "", h.Item2, "")
        Next
        ' Holidays are saved before the schedule rows, and OverlapGuard.달력읽기 is called only after
        ' both saves have finished.
        EasyEduDb.Save공휴일(0, 공)
        ' Only four ceremonies are seeded, all under year "2027" with an empty semester column.
        ' The closing ceremony falls in the next calendar year.
        EasyEduDb.Save학사일정(0, Table("연도,학기,항목명,날짜,요일,비고",
            {"2027", "", "시업식", "2027.03.02", "", ""}, {"2027", "", "여름방학식", "2027.07.16", "", ""},
            {"2027", "", "여름개학식", "2027.08.18", "", ""}, {"2027", "", "종업식", "2028.01.06", "", ""}))
        ' Grade 3 and the flag True are the same arguments the Finally in 달력째로 passes.
        OverlapGuard.달력읽기(3, True)
    End Sub

    ''' <summary>
    ''' Wraps work in a seeded calendar. The holiday table is saved and restored outermost, and the
    ''' schedule table inside it.
    ''' </summary>
    Private Shared Sub 달력째로(일 As Action)
        ' Grade 3, class 1 is set up before anything is read, so the tables captured by 잠시 belong
        ' to that environment.
        EduEnv.Init(3, 1)
        잠시(Function() EasyEduDb.Get공휴일(0), Sub(t) EasyEduDb.Save공휴일(0, t),
            Sub() 잠시(Function() EasyEduDb.Get학사일정(0), Sub(t) EasyEduDb.Save학사일정(0, t),
                Sub()
                    달력넣기()
                    ' This Finally runs inside both 잠시 calls, so OverlapGuard.달력읽기 is invoked
                    ' while the seeded tables are still in place, before the originals are written
                    ' back.
                    Try : 일() : Finally : OverlapGuard.달력읽기(3, True) : End Try
                End Sub))
    End Sub

    <Fact>
    Public Sub 공휴일을_넣은_달력이_학기별_수업일수를_낸다()
        ' Holidays come back as tuples; only the date item is kept, in a set for Contains lookups.
        Dim 휴 = HolidayCalc.학년도공휴일(2027)
        Dim 날 = New HashSet(Of Date)(휴.Select(Function(t) t.Item1))
        ' 음력 명절과 대체공휴일: 부처님오신날 5.13, 추석 9.14~16, 광복절·개천절·한글날·성탄절의 대체일
        For Each d In {#5/13/2027#, #9/14/2027#, #9/15/2027#, #9/16/2027#, #8/16/2027#, #10/4/2027#, #10/11/2027#, #12/27/2027#}
            ' Each lunar-calendar and substitute holiday must be present, not only the fixed solar
            ' ones.
            Assert.Contains(d, 날)
        Next
        ' The day right after the Saturday holiday is a Sunday, so it must not appear in the set.
        Assert.DoesNotContain(#10/9/2027#.AddDays(1), 날)   ' 한글날(토)의 대체일은 일요일이 아니라 월요일(10.11)
        ' The last argument is an empty set of Saturday event days, so no Saturday is counted as a
        ' school day here.
        Dim 일수 = 학사일정계산기.학년수업일수(학사, 3, 날, New HashSet(Of Date))
        ' The first semester runs from the opening ceremony to the summer closing, with weekends
        ' and the holiday set removed.
        Assert.Equal(97, 일수.일학기)      ' 화면(학사일정)에서 본 값과 같다
        ' The second semester gets one day fewer than the first under the same holiday set.
        Assert.Equal(96, 일수.이학기)
        ' 토요일은 토요 행사일로 적혀 있을 때만 수업일이다
        Assert.Equal(5, 학사일정계산기.수업일수(#3/1/2027#, #3/7/2027#, New HashSet(Of Date)({#3/1/2027#}), New HashSet(Of Date)({#3/6/2027#})))
    End Sub

    ''' <summary>겨울방학이 2학기 안에 있는 학사일정(12.31 방학 · 2.1 개학 · 2.11 종업)을 넣고 일을 한다.</summary>
    Private Shared Sub 겨울방학낀달력(일 As Action)
        달력째로(
            Sub()
                ' This replaces the schedule that 달력째로 has just seeded. The outer 잠시 still writes
                ' the original back afterwards. The rows add a winter reopening and a later
                ' year-end ceremony.
                EasyEduDb.Save학사일정(0, Table("연도,학기,항목명,날짜,요일,비고",
                    {"2027", "", "시업식", "2027.03.02", "화", ""}, {"2027", "", "여름방학식", "2027.07.16", "금", ""},
                    {"2027", "", "여름개학식", "2027.08.18", "수", ""}, {"2027", "", "2학기시작일", "2027.08.18", "수", ""},
                    {"2027", "", "겨울방학식", "2027.12.31", "금", ""}, {"2027", "", "겨울개학식", "2028.02.01", "화", ""},
                    {"2027", "", "종업식", "2028.02.11", "금", ""}))
                일()
            End Sub)
    End Sub

    <Fact>
    Public Sub 겨울방학이_2학기안에_있으면_현황판_2학기_수업일수는_방학을_빼고_학사계산과_같다()
        겨울방학낀달력(
            Sub()
                ' The same holiday set as the seeded calendar is used, so the calculator and the
                ' dashboard start from identical holidays.
                Dim 휴 = New HashSet(Of Date)(HolidayCalc.학년도공휴일(2027).Select(Function(t) t.Item1))
                ' The input mirrors the seven rows saved by 겨울방학낀달력, with no Saturday event days.
                Dim 입력 As New 학사일정입력 With {.시업식 = #3/2/2027#, .여름방학식 = #7/16/2027#, .여름개학식 = #8/18/2027#, .이학기시작일 = #8/18/2027#,
                    .겨울방학식 = #12/31/2027#, .겨울개학식 = #2/1/2028#, .종업식 = #2/11/2028#}
                ' The expected count comes from the calculator rather than a literal, so the
                ' dashboard is checked against the same rule.
                Dim 기대 = 학사일정계산기.학년수업일수(입력, 3, 휴, New HashSet(Of Date)).이학기
                ' The dashboard is constructed only after the schedule rows are saved.
                Using 화면 As New Forms.HaksaDashboardForm()
                    ' The search walks every nested control through 모든칸, and the first label whose
                    ' text matches is taken.
                    Dim 이름 = 모든칸(화면).OfType(Of Label)().First(Function(l) l.Text = "2학기 수업일수")
                    ' The value is the control placed right after the label in its parent's
                    ' Controls collection, and its text is the count followed by "일". A change in
                    ' sibling order would break this lookup.
                    Assert.Equal(기대 & "일", 이름.Parent.Controls(이름.Parent.Controls.IndexOf(이름) + 1).Text)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub 수업일수_문서의_방학표는_학사일정의_방학날짜로_양끝을_넣어_센다()
        겨울방학낀달력(
            Sub()
                ' The disposable from 대화닫기 is created first and disposed last, so it spans the
                ' whole life of the form.
                Using 닫개 = 대화닫기(), 화면 As New Forms.HaksaForm()
                    ' BuildSusilsuHtml returns a file path, and the file's contents are read back
                    ' as text.
                    Dim 글 = File.ReadAllText(화면.BuildSusilsuHtml())
                    ' The open parenthesis after the date is where the weekday follows, so only
                    ' the date prefix is fixed.
                    Assert.Contains("2027.07.17(", 글)                      ' 여름방학식 다음 날부터
                    ' The break runs from the day after the winter closing through the day before
                    ' the reopening. Counting both ends gives 1 through 31, which is 31 days in
                    ' the sum cell.
                    Assert.Matches("2028\.01\.31\([^)]*\)</td><td class='sum'>31일", 글)   ' 겨울방학 1.1 ~ 1.31 = 31일
                End Using
            End Sub)
    End Sub

    ''' <summary>
    ''' This is a lazy pre-order walk: a parent is yielded before its children, and the root itself
    ''' is included. That is why First in the dashboard lookup finds the outermost match.
    ''' </summary>
    Private Shared Function 모든칸(c As Control) As IEnumerable(Of Control)
        Return {c}.Concat(c.Controls.Cast(Of Control)().SelectMany(Function(x) 모든칸(x)))
    End Function

    <Fact>
    Public Sub 학년행사는_비교과와_고정시간에_막히고_수업없는날도_알린다()
        달력째로(
            Sub()
                잠시(Function() EasyEduDb.Get비교과행사ByOwner("비-시험"), Sub(t) EasyEduDb.Save비교과행사("비-시험", t),
                    Sub()
                        ' A single school-health event is saved for grade 3, class 1, spanning
                        ' periods 3 to 3, under the owner key "비-시험".
                        EasyEduDb.Save비교과행사("비-시험", Table("담당,날짜,대상학년,대상반,행사명,적용과목,시작시간,종료시간",
                            {"보건", "2027-04-06", "3", "1", "성교육", "창체", "3", "3"}))
                        ' A grade event for periods 2 to 4 covers period 3, so it collides with
                        ' that one event.
                        Dim 걸 = OverlapGuard.검사(OverlapGuard.종류.학년행사, #4/6/2027#, 2, 4, 3, 1)
                        Assert.Equal("성교육", Assert.Single(걸).상대)
                        ' The reason names the kind of table that blocked the event, not the event
                        ' itself.
                        Assert.Equal("비교과행사", 걸(0).사유)
                        ' Periods 4 to 5 do not reach period 3, so nothing is reported.
                        Assert.Empty(OverlapGuard.검사(OverlapGuard.종류.학년행사, #4/6/2027#, 4, 5, 3, 1))   ' 교시가 안 겹침
                        Assert.Empty(OverlapGuard.검사(OverlapGuard.종류.학년행사, #4/6/2027#, 2, 4, 3, 2))   ' 다른 반
                        Assert.Empty(OverlapGuard.검사(OverlapGuard.종류.학년행사, #4/6/2027#, 2, 4, 4, 1))   ' 다른 학년
                    End Sub)
                ' This runs after the inner 잠시 has restored the event table. The hit comes from
                ' the seeded holiday list alone.
                Dim 휴일 = Assert.Single(OverlapGuard.검사(OverlapGuard.종류.학년행사, #5/13/2027#, 1, 1, 3, 1))
                ' A no-class day is reported in category 수업없는날, and its reason is the holiday
                ' name.
                Assert.Equal("수업없는날", 휴일.갈래) : Assert.Equal("부처님오신날", 휴일.사유)
                ' Reasons for days with no classes come from the seeded ceremonies: a day between
                ' the summer closing and reopening falls in the summer break.
                Assert.Equal("여름방학", OverlapGuard.수업없는사유(3, #8/2/2027#))
                ' A day before the opening ceremony is reported as before the semester starts.
                Assert.Equal("학기 시작 전", OverlapGuard.수업없는사유(3, #2/26/2027#))
                ' An ordinary Saturday with no Saturday event counts as a day without classes.
                Assert.Equal("토요일", OverlapGuard.수업없는사유(3, #4/10/2027#))
            End Sub)
    End Sub

    <Fact>
    Public Sub 비교과는_그_교시의_고정시간에_막힌다()
        달력째로(
            Sub()
                ' The year is read from settings so that the delete in Finally targets the same
                ' row.
                Dim 해 = AppSettings.gYear
                ' This fixes Korean in period 3 for grade 3 on that Wednesday.
                EasyEduDb.Save교과고정시간(3, "1학기", 해, "2027-04-07", "수", 3, "국어", "국", "", "", 1)
                Try
                    ' A 비교과 event over periods 2 to 4 contains the fixed period 3.
                    Dim 걸 = OverlapGuard.검사(OverlapGuard.종류.비교과, #4/7/2027#, 2, 4, 3, 1)
                    ' The predicate overload of Single lets other hits coexist, but exactly one of
                    ' them must have the reason 고정시간.
                    Assert.Equal("국어", Assert.Single(걸, Function(x) x.사유 = "고정시간").상대)
                Finally
                    ' The same key values are passed again, so the row saved above is removed even
                    ' if an assertion fails.
                    EasyEduDb.Delete교과고정시간(3, "1학기", 해, "2027-04-07", 3, -1)
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub 학교전체행사_화면이_저장한_학년체크로_학교행사끼리_겹침을_찾는다()
        달력째로(
            Sub()
                잠시(AddressOf EasyEduDb.Get학교행사, AddressOf EasyEduDb.Save학교행사,
                    Sub()
                        ' 학교전체행사 화면은 학년 칸을 체크 값(True/False) 그대로 저장한다
                        EasyEduDb.Save학교행사(Table("날짜,행사명,적용학년,학년1,학년2,학년3,학년4,학년5,학년6,시작시간,종료시간,적용과목",
                            {"2027.05.04", "학부모상담", "3학년", "False", "False", "True", "False", "False", "False", "1", "3", "창체(자)"},
                            {"2027.05.04", "체육대회", "전학년", "True", "True", "True", "True", "True", "True", "2", "4", "창체(자)"},
                            {"2027.05.04", "1학년 입학식", "1학년", "True", "False", "False", "False", "False", "False", "1", "2", "창체(자)"}))
                        ' Only rows in the 겹침 category are kept, so no-class-day hits from the
                        ' calendar cannot match these assertions.
                        Dim 줄 = OverlapGuard.전수점검_학교행사().Where(Function(r) r.걸림.갈래 = "겹침").ToList()
                        ' For grade 3, the counselling event (periods 1 to 3) and sports day
                        ' (periods 2 to 4) share period 2.
                        Assert.Contains(줄, Function(r) r.학년 = 3 AndAlso r.내이름 = "학부모상담" AndAlso r.걸림.상대 = "체육대회")
                        ' The entrance ceremony has only the grade-1 flag checked, so it must
                        ' never collide for grade 3.
                        Assert.DoesNotContain(줄, Function(r) r.학년 = 3 AndAlso r.걸림.상대 = "1학년 입학식")
                        ' AndAlso binds tighter than OrElse, so this matches any grade-1 row
                        ' against the ceremony or any row owned by it. The ceremony (periods 1 to
                        ' 2) shares period 2 with sports day.
                        Assert.Contains(줄, Function(r) r.학년 = 1 AndAlso r.걸림.상대 = "1학년 입학식" OrElse r.내이름 = "1학년 입학식")
                    End Sub)
            End Sub)
    End Sub

    <Fact>
    Public Sub 행사편집창에서_같은날_두번째_행사를_고쳐_저장하면_그_행사만_바뀐다()
        ' No calendar is seeded here; only the school event table is saved and restored.
        EduEnv.Init(3, 1)
        잠시(AddressOf EasyEduDb.Get학교행사, AddressOf EasyEduDb.Save학교행사,
            Sub()
                ' 두 번째 행사는 한 자리 월·일 날짜와 학년 표시 O로 적혀 있다 (예시 자료의 꼴)
                EasyEduDb.Save학교행사(Table("날짜,행사명,적용학년,학년1,학년2,학년3,학년4,학년5,학년6,시작시간,종료시간,적용과목",
                    {"2027.05.04", "체육대회", "전학년", "1", "1", "1", "1", "1", "1", "2교시", "4교시", "행사"},
                    {"2027.5.4", "학부모상담", "3학년", "", "", "O", "", "", "", "1교시", "1교시", "행사"}))
                ' The dialog is opened for the date and the "학교행사" argument. The disposable from
                ' 대화닫기 is created before it.
                Using 닫개 = 대화닫기(), f As New Forms.EventEditDialog(#5/4/2027#, "학교행사")
                    ' Show is called before the editor is looked up through Controls.Find.
                    f.Show()
                    ' Find searches recursively, and the first match is cast to the combo editor.
                    Dim 행사명 = DirectCast(f.contentPanel.Controls.Find("txtEvent", True)(0), DevExpress.XtraEditors.ComboBoxEdit)
                    행사명.EditValue = "학부모상담"
                    행사명.Text = "학부모 상담주간"
                    ' Saving happens inside the Using block, before the dialog is disposed.
                    f.btnSave.PerformClick()
                End Using
                ' The whole table is read back. It holds only the two rows for this date, so the
                ' assertions see every row.
                Dim 그날 = EasyEduDb.Get학교행사().Rows.Cast(Of DataRow)().ToList()   ' 표에는 이 날의 행사만 있다
                ' Sorting makes the comparison independent of row order. Exactly two names mean
                ' the first event is untouched and the second was renamed in place, not
                ' duplicated.
                Assert.Equal({"체육대회", "학부모 상담주간"}, 그날.Select(Function(r) r("행사명").ToString()).OrderBy(Function(x) x).ToArray())
                ' The renamed row was stored with "O" in its grade-3 column, but after saving it
                ' reads "1".
                Assert.Equal("1", 그날.Single(Function(r) r("행사명").ToString() = "학부모 상담주간")("학년3").ToString())
            End Sub)
    End Sub

    <Fact>
    Public Sub 달력을_표에_되적으면_같은날의_행사가_시각과_함께_남고_새_행사가_더해진다()
        ' Only the school event table is saved and restored; no calendar is seeded.
        EduEnv.Init(3, 1)
        잠시(AddressOf EasyEduDb.Get학교행사, AddressOf EasyEduDb.Save학교행사,
            Sub()
                EasyEduDb.Save학교행사(Table("날짜,행사명,적용학년,학년1,학년2,학년3,학년4,학년5,학년6,시작시간,종료시간,적용과목",
                    {"2027.05.04", "체육대회", "전학년", "1", "1", "1", "1", "1", "1", "2교시", "4교시", "행사"},
                    {"2027.05.04", "학부모상담", "3학년", "", "", "1", "", "", "", "1교시", "1교시", "행사"}))
                ' The scheduler form is built after both rows are saved.
                Using 닫개 = 대화닫기(), f As New Forms.SchedulerCalendarForm()
                    ' A plain appointment is created from the form's own storage and added to it,
                    ' so it sits beside whatever the form loaded.
                    Dim 새것 = f.schedulerStorage1.CreateAppointment(DevExpress.XtraScheduler.AppointmentType.Normal)
                    새것.Subject = "학예회" : 새것.Start = #5/4/2027# : 새것.End = #5/5/2027#
                    f.schedulerStorage1.Appointments.Add(새것)
                    ' SyncToDatabase is non-public, so it is invoked through reflection on the
                    ' instance with no arguments.
                    GetType(Forms.SchedulerCalendarForm).GetMethod("SyncToDatabase", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, Nothing)
                End Using
                ' The two existing rows keep their start periods, and the new event has an empty
                ' one. Ordinal ordering compares Hangul code points, so the three names sort the
                ' same way on any culture.
                Assert.Equal({"체육대회|2교시", "학부모상담|1교시", "학예회|"},
                    EasyEduDb.Get학교행사().Rows.Cast(Of DataRow)().Select(Function(r) r("행사명").ToString() & "|" & r("시작시간").ToString()).OrderBy(Function(x) x, StringComparer.Ordinal).ToArray())
            End Sub)
    End Sub

    <Fact>
    Public Sub 행사표_같은날_겹침과_행사일을_줄마다_짚는다()
        ' Row 0 stays empty; data starts at row 1, and column 0 is unused.
        Dim sh As New SheetView() With {.RowCount = 7, .ColumnCount = 6}
        ' The helper writes date, name, start, end and subject into columns 1 through 5. These are
        ' the same indexes later passed to DupCheck.검사.
        Dim 줄 = Sub(r As Integer, d As String, n As String, s As String, e As String, subj As String)
                    sh.Cells(r, 1).Value = d : sh.Cells(r, 2).Value = n : sh.Cells(r, 3).Value = s : sh.Cells(r, 4).Value = e : sh.Cells(r, 5).Value = subj
                End Sub
        줄(1, "2027.4.6", "현장체험학습", "2교시", "4교시", "창체")
        줄(2, "2027-04-06", "안전교육", "3", "3", "창체")          ' 다른 날짜 꼴이어도 같은 날
        줄(3, "2027.4.7", "독서", "3", "3", "국어")               ' 다른 날
        줄(4, "2027.5.4", "체육대회", "", "", "행사일")
        줄(5, "2027.5.4", "학예회", "", "", "행사일")
        줄(6, "2027.5.4", "받아쓰기", "1", "1", "국어")
        ' The five arguments are the column indexes for date, name, start, end and subject.
        Dim 걸 = DupCheck.검사(sh, 1, 2, 3, 4, 5)
        ' Only the later row of each clash is reported. Row 2 (period 3) falls inside row 1's
        ' periods 2 to 4, row 5 is the second full event day on the same date, and row 6 has a
        ' class on that event day. Rows 1, 3 and 4 are clean.
        Assert.Equal({2, 5, 6}, 걸.Select(Function(x) x.줄).OrderBy(Function(x) x).ToArray())
        ' The description names the shared period.
        Assert.Contains("3교시", 걸.First(Function(x) x.줄 = 2).설명)
        ' The message gives the number of event days on that date.
        Assert.Contains("행사일이 2개", 걸.First(Function(x) x.줄 = 5).설명)
        ' A class row on an event day is told there are no classes that day.
        Assert.Contains("수업이 없습니다", 걸.First(Function(x) x.줄 = 6).설명)
    End Sub

    <Fact>
    Public Sub 학년행사_화면은_다시읽으면_남은줄이_없고_저장을_멈추면_고정시간도_그대로다()
        달력째로(
            Sub()
                잠시(Function() EasyEduDb.Get학년행사(3), Sub(t) EasyEduDb.Save학년행사(3, t),
                    Sub()
                        ' Sixty rows are saved. The date is offset by i \ 3, so three events share
                        ' each day: i = 1 and 2 go to day 0, i = 3 to 5 go to day 1, and so on up
                        ' to day 20.
                        Dim 많이 = Table("날짜,행사명,시작시간,종료시간")
                        For i As Integer = 1 To 60 : 많이.Rows.Add(#5/3/2027#.AddDays(i \ 3).ToString("yyyy.MM.dd"), "옛행사" & i, "", "") : Next
                        ' The large table is saved before the form opens, so the form first loads
                        ' many rows.
                        EasyEduDb.Save학년행사(3, 많이)
                        ' The year is read once so that the save and the delete below use the same
                        ' key.
                        Dim 해 = AppSettings.gYear
                        Using 닫개 = 대화닫기(), 화면 As New Forms.HangsaGradeForm()
                            ' 다른 화면이 일괄 적용한 뒤 새로 읽으면, 앞서 늘어난 줄(51줄 넘어)에 옛 행사가 남지 않는다
                            EasyEduDb.Save학년행사(3, Table("날짜,행사명,시작시간,종료시간", {"2027.04.10", "토요체험", "2교시", "3교시"}))
                            화면.RefreshFromExternal()
                            ' Only the active sheet of the form's grid is checked.
                            Dim 시트 = 화면.Grid.ActiveSheet
                            ' The range starts at 1 and has RowCount - 1 items, so it covers every
                            ' row except header row 0.
                            Assert.DoesNotContain(Enumerable.Range(1, 시트.RowCount - 1), Function(r) 시트.Cells(r, 3).Text.StartsWith("옛행사"))
                            ' 수업 없는 날(토) 겹침 정리 물음을 취소하면 저장도, 행사와 겹친 고정시간 해제도 일어나지 않는다
                            EasyEduDb.Save교과고정시간(3, "1학기", 해, "2027-04-10", "토", 2, "국어", "국", "", "", 1)
                            ' Try/Finally makes sure the fixed period is removed however the
                            ' assertion ends.
                            Try
                                화면.지금저장()
                                ' Exactly one matching row must remain, meaning the fixed period
                                ' was not released by the save attempt.
                                Assert.Equal(1, EasyEduDb.Get교과고정시간(3, "1학기", 해, -1).Select("교시=2 AND 날짜='2027-04-10'").Length)
                            Finally
                                ' The fixed-period row is deleted with the same key values it was
                                ' saved under.
                                EasyEduDb.Delete교과고정시간(3, "1학기", 해, "2027-04-10", 2, -1)
                            End Try
                        End Using
                    End Sub)
            End Sub)
    End Sub

    ''' <summary>
    ''' Writes an event list to the web copy for the previous year, then loads it back into the
    ''' grade-event form.
    ''' </summary>
    <Fact>
    Public Sub 학년행사_화면의_전년도_가져오기는_첫행사를_제목줄_아래_첫줄에_넣는다()
        ' The school and year are changed below, so their current values are saved first.
        EduEnv.Init(3, 1)
        ' Both settings are captured together and restored together in Finally.
        Dim 학교 = AppSettings.gSchool, 해 = AppSettings.gYear
        ' The process id makes the school name unique to this run, so uploads do not mix with
        ' other runs or with real schools.
        AppSettings.gSchool = "전년도시험" & Process.GetCurrentProcess().Id & "초등학교"   ' 서버에 이 시험만의 학교
        Try
            ' The year is lowered by one only for the upload. Event rows carry dates from that
            ' year.
            AppSettings.gYear = (CInt(해) - 1).ToString()   ' 지난해 학교 공유본을 올려 둔다
            ' Two events are uploaded under grade 3, with the last flag True.
            EasyEduWebApi.Save학년행사ToWeb(3, Table("날짜,행사명", {"2026.04.07", "입학식"}, {"2026.04.08", "진단평가"}), True)
            ' The year is restored before the form opens, so the form runs in the current year and
            ' has to fetch the previous one.
            AppSettings.gYear = 해
            ' The disposable from 대화닫기 is created with True before the form.
            Using 닫개 = 대화닫기(True), 화면 As New Forms.HangsaGradeForm()
                ' The button's Click handler is non-public, so it is invoked through reflection
                ' with the form as sender.
                GetType(Forms.HangsaGradeForm).GetMethod("btnLoadLastYear_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                    Invoke(화면, {화면, EventArgs.Empty})
                ' The imported rows are read from the active sheet.
                Dim 시트 = 화면.Grid.ActiveSheet
                ' Row 0 must still hold the column header.
                Assert.Equal("행사명(단원명)", 시트.Cells(0, 3).Text)
                ' The imported rows must start directly under the header, in upload order.
                Assert.Equal({"입학식", "진단평가"}, {시트.Cells(1, 3).Text, 시트.Cells(2, 3).Text})
            End Using
        Finally
            ' Both settings are restored even if the upload or an assertion throws.
            AppSettings.gSchool = 학교 : AppSettings.gYear = 해
        End Try
    End Sub

    <Fact>
    Public Sub 일정점검에서_수업없는날의_학년행사를_지우면_그_행사만_지운다()
        달력째로(
            Sub()
                잠시(Function() EasyEduDb.Get학년행사(3), Sub(t) EasyEduDb.Save학년행사(3, t),
                    Sub()
                        ' 부처님오신날(5.13) 1교시에 학년행사 둘 — 하나는 학습주제가 있다
                        EasyEduDb.Save학년행사(3, Table("날짜,행사명,시작시간,종료시간,적용과목,학습주제",
                            {"2027-05-13", "현장체험학습", "1교시", "1교시", "창체", "안전교육"}, {"2027-05-13", "학년회의", "1교시", "1교시", "창체", ""}))
                        ' The check form is created after the events are saved, with 대화닫기(True)
                        ' held open around it.
                        Using 닫개 = 대화닫기(True), f As New Forms.ScheduleCheckForm()
                            ' The helper invokes a non-public instance method by name on the form,
                            ' passing the given arguments array.
                            Dim 부름 = Sub(n As String, a As Object()) GetType(Forms.ScheduleCheckForm).GetMethod(n, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, a)
                            부름("RunCheck", Nothing)
                            ' Both events share a date and period, so the row is picked by the
                            ' value in cell 4, which holds only one event's topic.
                            Dim 줄 = f.grid.Rows.Cast(Of DataGridViewRow)().Single(Function(r) Convert.ToString(r.Cells(4).Value) = "안전교육")
                            부름("OnDeleteOne", {줄.Index})   ' 지울까요? → 예
                        End Using
                        ' Only the event without a topic may remain in grade 3's table.
                        Assert.Equal({"학년회의"}, EasyEduDb.Get학년행사(3).Rows.Cast(Of DataRow)().Select(Function(r) r("행사명").ToString()).ToArray())
                    End Sub)
            End Sub)
    End Sub

    <Fact>
    Public Sub 학년행사와_그반_비교과가_같은_시간이면_알린다()
        ' The school is changed below, so the original is saved first.
        EduEnv.Init(3, 1)
        Dim 학교 = AppSettings.gSchool
        ' The process id keeps uploaded records apart from other runs.
        AppSettings.gSchool = "겹침시험" & Process.GetCurrentProcess().Id & "초등학교"   ' 서버에 이 시험만의 학교
        Try
            잠시(Function() EasyEduDb.Get학년행사(3), Sub(t) EasyEduDb.Save학년행사(3, t),
                Sub()
                    ' The events are a timed one over periods 2 to 4 and a full event day with no
                    ' periods on the next date.
                    EasyEduDb.Save학년행사(3, Table("날짜,행사명,시작시간,종료시간,적용과목",
                        {"2027-04-06", "현장체험학습", "2교시", "4교시", "창체"}, {"2027-04-07", "운동회", "", "", "행사일"}))
                    ' Builds one raw record with the keys exactly as the upload expects. The grade
                    ' key is fixed to "3", and the owner and subject are fixed too.
                    Dim 비 = Function(d As String, 반 As String, s As String, e As String, n As String) New Dictionary(Of String, String) From {
                        {"x2", d}, {"x4", "3"}, {"x5", 반}, {"x6", n}, {"x7", s}, {"x8", e}, {"x15", "보건"}, {"x16", "창체"}}
                    ' BigyoSaveRawKey must report success, or the conflict check below would run
                    ' against nothing.
                    Assert.True(EduApiClient.BigyoSaveRawKey(AppSettings.gCity, AppSettings.gSchool, AppSettings.gYear.ToString(), "비-보건",
                        New List(Of Dictionary(Of String, String)) From {
                            비("2027-04-06", "1", "4", "5", "성교육"), 비("2027-04-06", "2", "3", "3", "2반 상담"),
                            비("2027-04-06", "1", "5", "6", "뒤 교시"), 비("2027-04-07", "0", "1", "1", "전반 검진")}))
                    ' A forced refresh follows the upload, before 검사 is called.
                    HangsaBigyoConflict.강제갱신()
                    ' Class 1 of grade 3 is checked.
                    Dim 걸 = HangsaBigyoConflict.검사(3, 1)
                    ' Only two records match. The class-2 session is another class, and periods 5
                    ' to 6 start after the event ends at 4. The record with class "0" is still
                    ' reported for class 1.
                    Assert.Equal({"성교육", "전반 검진"}, 걸.Select(Function(x) x.비교과명).ToArray())
                    ' The reported span is the overlap: periods 2 to 4 intersected with 4 to 5
                    ' leaves 4 to 4.
                    Assert.Equal(4, 걸(0).시작교시) : Assert.Equal(4, 걸(0).끝교시)
                    ' The second hit comes from the full event day, so it is flagged as such.
                    Assert.True(걸(1).행사일인가)
                    ' An empty list is uploaded under the same key so the records do not stay on
                    ' the server.
                    EduApiClient.BigyoSaveRawKey(AppSettings.gCity, AppSettings.gSchool, AppSettings.gYear.ToString(), "비-보건", New List(Of Dictionary(Of String, String)))
                End Sub)
        Finally
            ' The refresh is called again after the school is restored.
            AppSettings.gSchool = 학교 : HangsaBigyoConflict.강제갱신()
        End Try
    End Sub

    <Fact>
    Public Sub 시간배당_검산은_국가기준_한도_감축금지를_어긴곳을_적는다()
        EduEnv.Init(3, 1)
        ' Builds a grade-3 allocation table for year "2099" from a draft holding only the given
        ' per-subject changes.
        Dim 안표 = Function(증감 As Dictionary(Of String, Integer)) SisuAutoDraft.안을표로(3, New SisuAutoDraft.안 With {.증감 = 증감}, "2099")
        ' Moving 17 hours from one subject to another keeps the total and must pass every check.
        Dim 통과 = SisuVerify.Check(3, "2099", 안표(New Dictionary(Of String, Integer) From {{"국어", 17}, {"사회", -17}}))
        ' On failure, the message lists every check line.
        Assert.True(통과.통과, String.Join(vbLf, 통과.줄들))
        ' Moving 34 hours takes 33% of physical education's 102 base hours.
        Dim 어긴 = SisuVerify.Check(3, "2099", 안표(New Dictionary(Of String, Integer) From {{"수학", 34}, {"체육", -34}}))
        ' Each check is looked up by its label.
        Dim 판정 = Function(검사 As String) 어긴.줄들.First(Function(x) x.검사 = 검사)
        Assert.Equal(SisuVerify.등급.어긋남, 판정("군 20% 한도").판정)     ' 체육 -34/102 = 33%
        Assert.Equal(SisuVerify.등급.어긋남, 판정("감축 금지").판정)
        ' The grade total still passes because +34 and -34 cancel out.
        Assert.Equal(SisuVerify.등급.통과, 판정("학년 총량").판정)
        ' With no changes, every row starts consistent, so one edited cell is the only error.
        Dim 셈틀림 = 안표(New Dictionary(Of String, Integer))
        셈틀림.Rows(0)("편성시수") = 999
        ' Setting planned hours to 999 breaks the sum of base plus change for that row.
        Dim r = SisuVerify.Check(3, "2099", 셈틀림)
        Assert.Equal(SisuVerify.등급.어긋남, r.줄들.First(Function(x) x.검사 = "편성 셈").판정)
        ' The same inflated cell also pushes the grade total off.
        Assert.Equal(SisuVerify.등급.어긋남, r.줄들.First(Function(x) x.검사 = "학년 총량").판정)
        ' A table with columns but no rows yields a 주의 result as its first line, not a pass.
        Assert.Equal(SisuVerify.등급.주의, SisuVerify.Check(3, "2099", Table("교과명,기준시수,증감시수,편성시수")).줄들(0).판정)
    End Sub

    <Fact>
    Public Sub 시간배당_검산의_학년군_총계는_두_학년의_학교자율시간을_넣어_센다()
        ' Builds a table per grade and saves grade 4's before checking grade 3.
        EduEnv.Init(3, 1)
        ' Each grade takes 34 hours from Korean and adds a school-autonomy row worth 34, with base
        ' 0, in the first row's semester. The grade total stays the same.
        Dim 자율표 = Function(학년 As Integer)
                      Dim 표 = SisuAutoDraft.안을표로(학년, New SisuAutoDraft.안 With {.증감 = New Dictionary(Of String, Integer) From {{"국어", -34}}}, "2099")
                      표.Rows.Add(표.Rows(0)("학기구분"), "학교자율", 0, 34, 34)
                      Return 표
                  End Function
        ' Grade 4's table is saved under the same year "2099" that the check reads.
        Dim 짝표 = 자율표(4)
        짝표.Columns.Add("비례모드")
        ' Grade 4 is stored before the check, so the grade-cluster total can include its autonomy
        ' row.
        EasyEduDb.Save시수조정(4, "2099", 짝표)
        Try
            ' The check runs for grade 3 with its own table, and the cluster line must pass once
            ' both grades' autonomy hours are counted.
            Dim 줄 = SisuVerify.Check(3, "2099", 자율표(3)).줄들.First(Function(x) x.검사 = "학년군 총계")
            Assert.Equal(SisuVerify.등급.통과, 줄.판정)
        Finally
            ' An empty table with the same six columns replaces grade 4's data afterwards.
            EasyEduDb.Save시수조정(4, "2099", Table("학기구분,교과명,기준시수,증감시수,편성시수,비례모드"))
        End Try
    End Sub

    <Fact>
    Public Sub 홈페이지_초안을_번호로_불러오면_학사날짜와_재량휴업일이_채워진다()
        ' The port comes from an environment variable, with a fallback when it is missing.
        EduEnv.Init(3, 1)
        ' The draft address is put in the registry value for the duration of the work.
        Dim 주소 = "http://127.0.0.1:" & If(Environment.GetEnvironmentVariable("STUB_SERVER_PORT"), "8099") & "/haksa_draft.php"
        레지스트리잠시("Software\EasyEdu\Main", "HaksaDraftUrl", 주소,
            Sub()
                ' The schedule form is created after the registry value is set.
                Using 닫개 = 대화닫기(), 화면 As New Forms.HaksaForm()
                    ' The year string is used both in the posted draft and in the expected cell
                    ' text.
                    Dim y = AppSettings.gYear, 번호 As String
                    ' The draft is posted with one ceremony date and one discretionary closure
                    ' day, and its code is read from the JSON reply.
                    Using wc As New Net.WebClient()
                        번호 = System.Text.Json.JsonDocument.Parse(wc.UploadString(주소 & "?act=save", "{""year"":""" & y & """,""dates"":{""sieop"":""" & y & "-03-03""},""jaedays"":[""" & y & "-05-04""]}")).RootElement.GetProperty("code").GetString()
                    End Using
                    ' The loader is given the returned code and the form that owns it, and
                    ' LoadWebDraft is called directly.
                    Call New Forms.HaksaForm.ShownActionState With {._draftId = 번호, ._ownerForm = 화면}.LoadWebDraft()
                    ' The ceremony date from the draft is expected in row 1, column 2, written
                    ' with dots instead of dashes.
                    Assert.Equal(y & ".03.03", 화면.fpHaksa.ActiveSheet.Cells(1, 2).Text)
                    ' The holiday sheet is checked separately from the schedule sheet.
                    Dim 공 = 화면.fpGonghyu.ActiveSheet
                    ' Every row of the holiday sheet is scanned, so the assertion does not depend
                    ' on where the day was inserted.
                    Assert.Contains(y & ".05.04", Enumerable.Range(0, 공.RowCount).Select(Function(r) 공.Cells(r, 1).Text))
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub 홈페이지_초안의_재량휴업일이_공휴일_첫줄에_이미_있으면_또_넣지_않는다()
        ' Same setup as the previous test, but the holiday sheet already holds the day.
        EduEnv.Init(3, 1)
        Dim 주소 = "http://127.0.0.1:" & If(Environment.GetEnvironmentVariable("STUB_SERVER_PORT"), "8099") & "/haksa_draft.php"
        레지스트리잠시("Software\EasyEdu\Main", "HaksaDraftUrl", 주소,
            Sub()
                ' The form is created before the sheet is trimmed.
                Using 닫개 = 대화닫기(), 화면 As New Forms.HaksaForm()
                    ' The holiday sheet is cut to one row holding the same date the draft will
                    ' bring.
                    Dim y = AppSettings.gYear, 공 = 화면.fpGonghyu.ActiveSheet, 번호 As String
                    공.RowCount = 1 : 공.Cells(0, 1).Value = y & ".05.04"
                    ' The draft has no ceremony dates, only the discretionary day that is already
                    ' in the sheet.
                    Using wc As New Net.WebClient()
                        번호 = System.Text.Json.JsonDocument.Parse(wc.UploadString(주소 & "?act=save", "{""year"":""" & y & """,""dates"":{},""jaedays"":[""" & y & "-05-04""]}")).RootElement.GetProperty("code").GetString()
                    End Using
                    ' LoadWebDraft is called directly with the returned code and the owning form.
                    Call New Forms.HaksaForm.ShownActionState With {._draftId = 번호, ._ownerForm = 화면}.LoadWebDraft()
                    ' The row count must stay at 1, so no duplicate row was added.
                    Assert.Equal(1, 공.RowCount)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub 급식시간을_한꺼번에_넣어_저장하면_그대로_돌아온다()
        ' Builds six standard rows, fills lunch start times per grade, saves them, and reads one
        ' back.
        EduEnv.Init(3, 1)
        ' Six rows are built: grades 1 to 3, classes 1 and 2 each.
        Dim 줄들 As New List(Of 학급시정)
        For g As Integer = 1 To 3 : For b As Integer = 1 To 2 : 줄들.Add(학급시정.표준형(g, b)) : Next : Next
        ' Starting at 730 minutes (12:10) with a 15-minute step gives 730, 745 and 760 for grades
        ' 1, 2 and 3, keyed by grade when the flag is False.
        Dim 값 = SijeongBulk.죽채우기(줄들, False, 12 * 60 + 10, 15)
        Assert.Equal({730, 745, 760}, {"1학년", "2학년", "3학년"}.Select(Function(k) 값(k)).ToArray())
        ' Each row takes its grade's start from the map, converted to a time, with a 50-minute
        ' lunch.
        For Each v In 줄들 : v.급식시작 = 학급시정.시각(값(SijeongBulk.열쇠(v, False))) : v.급식분 = 50 : Next
        ' The save message counts all six rows.
        Assert.Contains("6학급 저장", SijeongStore.여러줄저장(줄들, "2099"))
        ' Grade 3, class 2 is read back for year "2099".
        Dim 다시 = SijeongStore.읽기(3, 2, "2099")
        ' 760 minutes is 12:40, which comes back as "1240". The row must not be marked 물려받음.
        Assert.Equal("1240", 다시.급식시작) : Assert.Equal(50, 다시.급식분) : Assert.False(다시.물려받음)
        ' 살피기: 다음 교시가 급식이 끝나기 전이면 막고(🔴), 같은 때 세 줄이 먹으면 알린다
        Dim 살필값 = 줄들.Select(Function(v) SijeongBulk.열쇠(v, True)).ToDictionary(Function(k) k, Function(k) Tuple.Create(760, 40, -1))
        ' Every class key starts lunch at 760 for 40 minutes, with -1 as the third value.
        Dim 말 = SijeongBulk.살피기(줄들, True, 살필값)
        ' An empty string means no row is blocked.
        Assert.Equal("", SijeongBulk.막을것(말))
        ' All six rows share the same window, so the count warning appears.
        Assert.Contains(말, Function(s) s.Contains("6개 줄이 함께"))
        살필값("1-1") = Tuple.Create(760, 40, 780)
        ' With 780 as the third value, it falls before lunch ends at 760 + 40 = 800, so class 1-1
        ' is blocked first, for period 5.
        Assert.StartsWith("🔴1-1 5교시", SijeongBulk.막을것(SijeongBulk.살피기(줄들, True, 살필값)))
    End Sub

    <Fact>
    Public Sub 학년초설정_메뉴의_공휴일등록이_공휴일화면을_연다()
        ' Clicks the menu tile and expects exactly one holiday window among the open forms.
        EduEnv.Init(3, 1)
        ' The menu form is created before the disposable from 대화닫기.
        Using f As New Forms.HaksaMenuForm(), 닫개 = 대화닫기()
            ' Show is called before the click on the tile.
            f.Show()
            ' The tile is found by its caption, and exactly one button must carry it.
            f.flpMenu.Controls.OfType(Of Button)().Single(Function(b) b.Text = "공휴일 등록").PerformClick()
            ' Single fails if the click opened no holiday window or more than one.
            Dim 공휴 = Application.OpenForms.OfType(Of Forms.GonghyuForm)().Single()
            공휴.Close()
        End Using
    End Sub

    <Fact>
    Public Sub 학년초설정_메뉴는_옮겨_저장한_타일_순서로_다시_열린다()
        ' The saved tile order is set to an empty string while the work runs.
        EduEnv.Init(3, 1)
        레지스트리잠시("Software\EasyEdu\Main", "학사메뉴순서", "",
            Sub()
                ' The first form performs the drag; the second one, created after it, checks the
                ' saved order.
                Using f As New Forms.HaksaMenuForm()
                    ' 비교과 타일을 끌어 첫 타일 위에 놓는다; 버튼은 끌기를 끝내는 클릭을 MouseUp보다 먼저 낸다
                    Dim 숨은 = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                    ' OnMouseDown and related methods are protected on Control, so they are
                    ' invoked through reflection on the 비교과 tile with a left-button event at the
                    ' given point.
                    Dim 마우스 = Sub(이름 As String, 점 As Drawing.Point) GetType(Control).GetMethod(이름, 숨은).Invoke(f.btnBigyo, {New MouseEventArgs(MouseButtons.Left, 1, 점.X, 점.Y, 0)})
                    ' OnClick is invoked the same way, on whichever button is passed in.
                    Dim 누름 = Sub(b As Button) GetType(Control).GetMethod("OnClick", 숨은).Invoke(b, {EventArgs.Empty})
                    ' Open forms are listed before the gestures, so any window they open can be
                    ' told apart.
                    Dim 전 = Application.OpenForms.Cast(Of Form)().ToList()
                    마우스("OnMouseDown", New Drawing.Point(5, 5))
                    마우스("OnMouseMove", f.btnBigyo.PointToClient(f.flpMenu.PointToScreen(f.flpMenu.Controls(0).Location + New Drawing.Size(5, 5))))
                    누름(f.btnBigyo)
                    마우스("OnMouseUp", New Drawing.Point(-1, -1))
                    누름(f.btnGonghyu)                                 ' the next click opens its window
                    ' Only forms opened after the snapshot are kept, and they are closed before
                    ' the assertion.
                    Dim 열린 = Application.OpenForms.Cast(Of Form)().Except(전).ToList()
                    For Each x In 열린 : x.Close() : Next
                    ' The click that ends the drag must not open the 비교과 window; only the
                    ' following click on the holiday tile does.
                    Assert.Equal({"GonghyuForm"}, 열린.Select(Function(x) x.GetType().Name))
                End Using
                ' A fresh form must read back the order saved by the drag.
                Using f As New Forms.HaksaMenuForm()
                    ' The 비교과 tile must be first in the panel.
                    Assert.Same(f.btnBigyo, f.flpMenu.Controls(0))
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub 학사일정_한글의_월별_수업일수는_두_학기_달력에_걸친_달을_더해_적는다()
        ' 달(A열)과 그 달의 수업일수(I열)를 번갈아 적은 학기 달력
        Dim 달력 = Function(줄 As String())
                     ' Builds one sheet whose rows alternate month and day count: the month goes
                     ' in column 0, the count in column 8.
                     Dim sp As New FpSpread()
                     ' The row count is half the array length, so each pair of strings becomes one
                     ' row.
                     sp.Sheets.Add(New SheetView() With {.RowCount = 줄.Length \ 2, .ColumnCount = 9})
                     ' Entry 2r is the month label and entry 2r + 1 is its day count.
                     For r = 0 To 줄.Length \ 2 - 1 : sp.Sheets(0).Cells(r, 0).Value = 줄(2 * r) : sp.Sheets(0).Cells(r, 8).Value = 줄(2 * r + 1) : Next
                     Return sp
                 End Function
        ' The first calendar has July 12, August 3 and a subtotal row of 15. The second has August
        ' 9 and September 20.
        Dim ex As New HaksaHwpExporter(EduEnv.Init(3, 1), 3, "2027", "테스트초등학교", New FpSpread(),
            달력({"7월", "12", "8월", "3", "1학기 소계", "15"}), 달력({"8월", "9", "9월", "20"}), New List(Of Date), 95, 95)
        ' 등록 검사 뒤의 일: 한글 양식에 두 학기 달력을 차례로 적는다 (Export가 부르는 그대로)
        Dim bf = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        ' InitHwp must return True before the private field is read.
        Assert.True(CBool(GetType(HaksaHwpExporter).GetMethod("InitHwp", bf).Invoke(ex, Nothing)))
        ' The field is held as Object, so the calls below are late-bound.
        Dim hwp = GetType(HaksaHwpExporter).GetField("hwp", bf).GetValue(ex)
        ' The template file is written to the temp folder with one field per month.
        Dim 양식 = Path.Combine(Path.GetTempPath(), "학사일정-월별.ssh")
        File.WriteAllText(양식, "|{7월수업일수}|{8월수업일수}|{9월수업일수}|")
        ' Open must succeed before the fields can be filled.
        Assert.True(hwp.Open(양식, "", ""))
        ' Both calendars are filled in order for 2027, the same order Export uses.
        For Each 판 In {"fpCalendar", "fpCalendar2"}
            GetType(HaksaHwpExporter).GetMethod("FillMonthlyStudyDays", bf).Invoke(ex, {GetType(HaksaHwpExporter).GetField(판, bf).GetValue(ex), 2027})
        Next
        ' August spans both semesters: 3 + 9 = 12. July keeps 12 and September keeps 20. The
        ' subtotal row is not read as a month.
        Assert.Equal({"12", "12", "20"}, {"7", "8", "9"}.Select(Function(m) CStr(hwp.GetFieldText(m & "월수업일수"))).ToArray())
    End Sub

    <Fact>
    Public Sub 공휴일_한글출력은_미등록이면_막히고_그_뒤에서는_자료로_본문을_만든다()
        ' Init returns the base folder, and the output folder is derived from it.
        Dim 바탕 = EduEnv.Init(3, 1)
        Dim 해 = AppSettings.gYear
        ' Two holidays are given out of date order, followed by an empty row.
        Dim 행 = New List(Of String()) From {New String() {"2027.09.15", "수", "추석", ""}, New String() {"2027.05.13", "목", "부처님오신날", ""}, New String() {"", "", "", ""}}
        ' This is the folder the export writes into.
        Dim 출력폴더 = Path.Combine(바탕, "한글출력자료")
        AppSettings.gYear = "2099"   ' 이 시험만의 학년도 — 다른 학년도의 등록 값은 건드리지 않는다
        Try
            ' 미등록 학교: 안내 창을 띄우고 아무 파일도 쓰지 않는다 (안내 창은 곧 닫아 준다)
            Using 닫개 = 대화닫기()
                ' For an unregistered school, Export returns an empty string while the disposable
                ' from 대화닫기 is held.
                Assert.Equal("", New Gonghyu.GonghyuHwpExporter(바탕, "2099", "테스트초등학교", "서울").Export(행, False))
            End Using
            ' Passes if the folder is missing or holds no file starting with "2099".
            Assert.False(Directory.Exists(출력폴더) AndAlso Directory.GetFiles(출력폴더, "2099*").Length > 0)
            ' 등록 검사 뒤의 일: 걸러 정렬한 행으로 문서 본문을 만든다 (검사는 그대로 두고 그 뒤부터 시험한다)
            Dim 본문 = GetType(Gonghyu.GonghyuHwpExporter).GetMethod("BuildHtml", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            ' BuildHtml is invoked on a new exporter with the first two rows reversed, which puts
            ' them in date order and drops the empty row.
            Dim 글 = CStr(본문.Invoke(New Gonghyu.GonghyuHwpExporter(바탕, "2099", "테스트초등학교", "서울"), {행.Take(2).Reverse().ToList()}))
            ' Both holidays must appear in the generated text.
            Assert.Contains("부처님오신날", 글)
            Assert.Contains("2027.09.15", 글)
        Finally
            ' The year is restored even if an assertion throws.
            AppSettings.gYear = 해
        End Try
    End Sub

    <Fact>
    Public Sub 급식을_몇분씩_어긋나게_셋이_함께_먹으면_식당_자리를_살피라고_알린다()
        ' Three grade-4 classes start lunch two minutes apart, each eating for 40 minutes.
        EduEnv.Init(3, 1)
        ' One standard row is built for each of grade 4's three classes.
        Dim 줄들 As New List(Of 학급시정)
        For b As Integer = 1 To 3 : 줄들.Add(학급시정.표준형(4, b)) : Next
        ' 4학년 세 반이 12:30 · 12:32 · 12:34에 40분씩 먹는다 — 12:34부터 세 반이 함께 식당에 있다
        Dim 값들 As New Dictionary(Of String, Tuple(Of Integer, Integer, Integer)) From {
            {"4-1", Tuple.Create(750, 40, -1)}, {"4-2", Tuple.Create(752, 40, -1)}, {"4-3", Tuple.Create(754, 40, -1)}}
        ' Windows 750–790, 752–792 and 754–794 all overlap from 754 to 790, so three rows are
        ' reported together.
        Assert.Contains(SijeongBulk.살피기(줄들, True, 값들), Function(s) s.Contains("3개 줄이 함께"))
    End Sub
End Class
