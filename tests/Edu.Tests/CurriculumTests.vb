Imports System.Drawing
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Forms
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly
Imports DevExpress.WindowsMailClient.Win.Services

''' <summary>
''' Curriculum editing and related areas, on grade 5 class 2 so no other test's grade is touched;
''' each test removes what it stored.
''' </summary>
Public Class CurriculumTests
    ''' <summary>
    ''' Grade 5 is used in every Init, save and cleanup below, so rows other tests write for other
    ''' grades are never touched.
    ''' </summary>
    Private Const Hak As Integer = 5

    ' 교과 양식 시트에 (대단원, 차시, 학습주제, 관련영역1) 줄들을 채운 것
    Private Shared Function SubjectSheet(ParamArray rows As String()()) As FpSpread
        ' A hidden 100×100 spread is enough to open the form template and write cells into it
        ' without showing a window.
        Dim sp As New FpSpread() With {.Visible = False, .Size = New Size(100, 100)}
        sp.Open(CurriculumSeedBuilder.FormTemplatePath(False))
        ' Nothing as the held-row set means no row of the template is skipped.
        CurriculumSeedBuilder.ApplyRowsToGrid(sp.Sheets(0), RowTable(rows), False, Nothing)
        Return sp
    End Function

    Private Shared Function RowTable(rows As String()()) As DataTable
        Dim dt As New DataTable()
        ' Columns come from CurriRowCols so the table has every column ApplyRowsToGrid reads. Each
        ' row needs at least four values, and a fifth fills "so".
        For Each c In EduApiClient.CurriRowCols : dt.Columns.Add(c) : Next
        For Each r In rows
            Dim dr = dt.NewRow()
            dr("de") = r(0) : dr("cha") = r(1) : dr("ju") = r(2) : dr("k1") = r(3)
            If r.Length > 4 Then dr("so") = r(4)
            dt.Rows.Add(dr)
        Next
        Return dt
    End Function

    Private Shared Sub SaveCurriculum(학기 As String, ParamArray rows As String()())
        Using sp = SubjectSheet(rows)
            ' The sheet is stored as JSON in the 교육과정2 data for grade 5, subject "국", in the
            ' current school year.
            EasyEduDb.Save교육과정2(Hak, 학기, "국", "국어", AppSettings.gYear, CurriculumGridJson.SheetToJson(sp.Sheets(0), 0, -1))
        End Using
    End Sub

    ' 연간시간표: 3월 첫 월요일 주(1학기)와 9월 첫 월요일 주(2학기). 9월 주의 화요일은 공휴일.
    Private Shared Function FirstMonday(month As Integer) As Date
        ' gYear is converted with CInt, so a year that isn't numeric throws here.
        Dim d As New Date(CInt(AppSettings.gYear), month, 1)
        ' Steps forward one day at a time from the 1st. A 1st that is a Monday is returned as is;
        ' a 1st that is a Wednesday gives the 6th.
        While d.DayOfWeek <> DayOfWeek.Monday : d = d.AddDays(1) : End While
        Return d
    End Function

    Private Shared Function Day(ParamArray v As String()) As String
        ' Always exactly ten quoted slots: the given values, then empty strings, with values past
        ' ten ignored. For example, Day("국","수") gives "국","수" and eight "".
        Return "[" & String.Join(",", Enumerable.Range(0, 10).Select(Function(i) """" & If(i < v.Length, v(i), "") & """")) & "]"
    End Function

    Private Shared Function Week(n As Integer, m As Date, mon As String, tue As String, wed As String, tags As String) As String
        ' The period runs from Monday to Friday (m+4), for example "3.2-3.6". Thursday to Saturday
        ' are always empty, and tags is inserted raw, so the caller must pass valid JSON members.
        Return "{""week"":" & n & ",""period"":""" & m.Month & "." & m.Day & "-" & m.AddDays(4).Month & "." & m.AddDays(4).Day & """,""days"":5," &
            """mon"":" & mon & ",""tue"":" & tue & ",""wed"":" & wed & ",""thu"":" & Day() & ",""fri"":" & Day() & ",""sat"":" & Day() &
            ",""tags"":{" & tags & "},""bigo"":""""}"
    End Function

    Private Shared Sub SaveAnnualTimetable()
        Dim sem1 = Week(1, FirstMonday(3), Day("국", "수"), Day(), Day(), "")
        ' In the September week Tuesday holds "국", but its tag marks all ten Tuesday slots as
        ' holiday, so code that honours holidays must skip that day.
        Dim sem2 = Week(2, FirstMonday(9), Day("국", "수", "창"), Day("국"), Day("자", "국"), """tue"":" & Day(Enumerable.Repeat("holiday", 10).ToArray()))
        EasyEduDb.Save연간시간표2(Hak, 2, "연간", AppSettings.gYear, "", "{""weeks"":[" & sem1 & "," & sem2 & "]}")
    End Sub

    Private Shared Sub CleanUp()
        Using cn = EasyEduDb.GetConnection()
            For Each t In {"관련영역", "교육과정2", "교육과정"}
                ' The table name comes only from the fixed list above; the grade is a parameter.
                Using cmd As New System.Data.SQLite.SQLiteCommand("DELETE FROM " & t & " WHERE 학년=@h", cn)
                    cmd.Parameters.AddWithValue("@h", Hak)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
        EasyEduDb.Delete연간시간표2(Hak, 2, AppSettings.gYear)
        ' The chasi cache is cleared so the next test's status summary doesn't reuse counts from
        ' deleted rows.
        RelatedAreaService.InvalidateChasiCache()
    End Sub

    <Fact>
    Public Sub ChangcheRule_JudgesAreasAndWritesCellsInTheSchoolsMode()
        EduEnv.Init(Hak, 2)
        ' " 동 아 리 " with spaces inside still maps to 동아리, and "봉사활동" also maps to 동아리. "창" and
        ' "창체종합" give 미정, while "창(정보)" gives 기타.
        Dim cases As New Dictionary(Of String, 창체영역) From {
            {"자", 창체영역.자율}, {"창체(자)", 창체영역.자율}, {"자율자치활동", 창체영역.자율}, {"봉사활동", 창체영역.동아리},
            {" 동 아 리 ", 창체영역.동아리}, {"진로", 창체영역.진로}, {"창", 창체영역.미정}, {"창체종합", 창체영역.미정},
            {"입학초기적응", 창체영역.입학초}, {"안전한생활", 창체영역.기타}, {"창(정보)", 창체영역.기타},
            {"국어", 창체영역.없음}, {"", 창체영역.없음}}
        For Each kv In cases
            Assert.Equal(kv.Value, ChangcheRule.영역판정(kv.Key))
        Next
        ' Nothing is accepted and judged 없음, like the empty string.
        Assert.Equal(창체영역.없음, ChangcheRule.영역판정(Nothing))
        Dim split = AppSettings.gChangcheSplit
        Try
            ' With the split on, each area keeps its own one-letter code. A non-changche name such
            ' as "국어" comes back unchanged.
            AppSettings.gChangcheSplit = True
            Assert.Equal({"자", "동", "진", "창", "입", "안", "국어"}, {"자율", "봉사", "진로활동", "창체", "입학초기적응", "안전", "국어"}.Select(AddressOf ChangcheRule.모드코드))
            AppSettings.gChangcheSplit = False
            ' With the split off, 자율, 봉사 and 진로 all collapse to "창", but 안전 keeps "안".
            Assert.Equal({"창", "창", "창", "안"}, {"자율", "봉사", "진로활동", "안전"}.Select(AddressOf ChangcheRule.모드코드))
        Finally
            ' The setting is put back in Finally because later tests read gChangcheSplit.
            AppSettings.gChangcheSplit = split
        End Try
        Assert.Equal({"창체(자)", "창체(동)", "창체(진)", "창체", "입학초기적응", ""}, {"자", "봉", "진", "창", "입", "국"}.Select(AddressOf ChangcheRule.표시이름))
        ' 봉사 and 동아리 get separate column keys ("봉", "동"), while plain "창" has none ("").
        Assert.Equal({"자", "봉", "동", "진", ""}, {"자율", "봉사", "동아리", "진로", "창"}.Select(AddressOf ChangcheRule.영역열키))
        Assert.Equal({"자율자치활동", "봉사활동", "동아리활동", "진로활동", "국어"}, {"자율", "봉사활동", "동", "진", " 국어 "}.Select(AddressOf ChangcheRule.영역이름정규화))
        Assert.True(ChangcheRule.총합포함("보건")) : Assert.False(ChangcheRule.총합포함("수학"))
    End Sub

    <Fact>
    Public Sub CurriculumRows_GoIntoTheFormAndComeBackOut_SkippingNoticeAndHeldRows()
        EduEnv.Init(Hak, 2)
        Assert.True(CurriculumSeedBuilder.IsChangcheCode("동")) : Assert.False(CurriculumSeedBuilder.IsChangcheCode("국"))
        ' The third row has no 차시 or 주제, only a "so" value. The fourth has only a 대단원.
        Dim rows = RowTable({({"1. 재미있는 말", "1/10", "시 읽기", "인성교육"}), ({"1. 재미있는 말", "2/10", "시 낭송하기", ""}), ({"2. 문단", "", "", "", "문단 읽기"}), ({"3. 대단원만", "", "", ""})})
        Using sp As New FpSpread() With {.Visible = False, .Size = New Size(100, 100)}
            sp.Open(CurriculumSeedBuilder.FormTemplatePath(False))
            Dim s = sp.Sheets(0)
            ' Notice rows are found in the template before writing. They must still be notice rows
            ' after the apply.
            Dim notice = Enumerable.Range(0, s.RowCount).Where(Function(r) CurriculumSeedBuilder.IsCurriNoticeRow(s, r)).ToList()
            Assert.NotEmpty(notice)
            ' Two rows past the last notice row is passed as held, so that row must neither be
            ' written nor read back.
            Dim held = notice.Max() + 2
            CurriculumSeedBuilder.ApplyRowsToGrid(s, rows, False, New HashSet(Of Integer) From {held})
            Assert.True(notice.All(Function(r) CurriculumSeedBuilder.IsCurriNoticeRow(s, r)))
            Dim back = CurriculumSeedBuilder.ExtractRowsFromGrid(s, False)
            ' 대단원만 있는 줄은 자료 줄이 아니다
            Assert.Equal({"1/10", "2/10", ""}, back.Rows.Cast(Of DataRow).Select(Function(r) r("cha").ToString()))
            Assert.Equal({"시 읽기", "시 낭송하기", ""}, back.Rows.Cast(Of DataRow).Select(Function(r) r("ju").ToString()))
            Assert.Equal("인성교육", back.Rows(0)("k1"))
            ' No returned grid row may be the held row or a notice row.
            Assert.DoesNotContain(held, back.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("_gridRow"))))
            Assert.DoesNotContain(back.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("_gridRow"))), Function(r) notice.Contains(r))
            ' 웹 올리기: 차시도 주제도 없는 줄은 빠진다
            Assert.Equal(2, CurriculumSeedBuilder.ExtractRowsForWeb(s).Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub RelatedAreasMappedToRows_ShowInTheStatusHours()
        EduEnv.Init(Hak, 2)
        Try
            Dim msg As String = ""
            ' The duplicate "인성교육" is added only once, so two areas are added.
            Assert.Equal(2, RelatedAreaService.AddMasterAreas(Hak, New List(Of String) From {"인성교육", "안전교육", "인성교육"}, True, msg))
            ' "◆ 안전교육" adds nothing.
            Assert.Equal(0, RelatedAreaService.AddMasterAreas(Hak, New List(Of String) From {"◆ 안전교육"}, True, msg))
            SaveCurriculum("2학기", {"1. 재미있는 말", "1/10", "시 읽기", ""}, {"1. 재미있는 말", "2/10", "시 낭송하기", ""})
            Dim phys As New List(Of Integer)
            Using sp = SubjectSheet({"1. 재미있는 말", "1/10", "시 읽기", ""}, {"1. 재미있는 말", "2/10", "시 낭송하기", ""})
                ' The two lessons' physical grid rows are found by writing the same rows into a
                ' fresh template sheet. This works because SaveCurriculum built its sheet the same
                ' way.
                phys = CurriculumSeedBuilder.ExtractRowsFromGrid(sp.Sheets(0), False).Rows.Cast(Of DataRow).Select(Function(r) CInt(r("_gridRow"))).ToList()
            End Using
            Dim edit = Function(row As Integer, a1 As String, a2 As String) New CurriculumSeedBuilder.Curri2AreaEdit With {
                .학년 = Hak, .학기 = "2학기", .교과코드 = "국", .교과명 = "국어", .물리행 = row, .관1 = a1, .관2 = a2, .관3 = ""}
            ' 두 줄을 한 묶음(학년·학기·교과)으로 저장 → 1
            Assert.Equal(1, CurriculumSeedBuilder.SyncRelatedAreasToCurri2(AppSettings.gYear, New List(Of CurriculumSeedBuilder.Curri2AreaEdit) From {
                edit(phys(0), "인성교육", "환경교육"), edit(phys(1), "인성교육", "")}))
            ' 정규화 표(교육과정)를 고칠 수 없으면 저장한 묶음으로 세지 않고 실패를 올린다
            표이름("교육과정", "교육과정_잠시")
            ' The table is renamed back in Finally so the later steps and CleanUp find it.
            Try
                Assert.ThrowsAny(Of Exception)(Function() CurriculumSeedBuilder.SyncRelatedAreasToCurri2(AppSettings.gYear, New List(Of CurriculumSeedBuilder.Curri2AreaEdit) From {edit(phys(0), "인성교육", "환경교육")}))
            Finally
                표이름("교육과정_잠시", "교육과정")
            End Try
            ' 시트 밖 줄, 저장된 교육과정이 없는 학기, 빈 목록은 아무것도 저장하지 않는다
            Assert.Equal(0, CurriculumSeedBuilder.SyncRelatedAreasToCurri2(AppSettings.gYear, New List(Of CurriculumSeedBuilder.Curri2AreaEdit) From {edit(99999, "안전교육", "")}))
            Dim other = edit(phys(0), "안전교육", "") : other.학기 = "1학기"
            Assert.Equal(0, CurriculumSeedBuilder.SyncRelatedAreasToCurri2(AppSettings.gYear, New List(Of CurriculumSeedBuilder.Curri2AreaEdit) From {other}))
            Assert.Equal(0, CurriculumSeedBuilder.SyncRelatedAreasToCurri2(AppSettings.gYear, Nothing))
            ' Cleared so the summary is computed from the edits just saved.
            RelatedAreaService.InvalidateChasiCache()
            Dim st = RelatedAreaService.GetStatusSummary(Hak).Rows.Cast(Of DataRow).ToDictionary(Function(r) r("영역명").ToString())
            ' 인성교육 was mapped to both lessons. The joined columns after the first two must read
            ' exactly "1|0|2|2|+1".
            Assert.Equal("1|0|2|2|+1", String.Join("|", st("인성교육").ItemArray.Skip(2)))
            ' 안전교육 is in the master list but mapped to no row, and its 비고 is "-1".
            Assert.Equal("-1", st("안전교육")("비고"))
            ' 환경교육 was used without being in the list. It appears under a "⚠ " name with 비고 "목록밖".
            Assert.Equal("목록밖", st("⚠ 환경교육")("비고"))
        Finally
            CleanUp()
        End Try
    End Sub

    <Fact>
    Public Sub SubjectDateMapper_GivesEachSemestersLessonSlotsInOrder_SkippingHolidays()
        EduEnv.Init(Hak, 2)
        Try
            SaveAnnualTimetable()
            Dim m As New SubjectDateMapper(Hak, 2, AppSettings.gYear, False)
            Dim sep = FirstMonday(9), mar = FirstMonday(3)
            ' Label is month, two-digit day and period, for example the 7th of September in period
            ' 1 gives "9.07-1".
            Dim lbl = Function(d As Date, p As Integer) d.Month & "." & d.ToString("dd") & "-" & p
            ' September week: 국 is in Monday slot 1 and Wednesday slot 2. Tuesday's 국 is a holiday
            ' and is skipped, giving exactly two labels.
            Assert.Equal({lbl(sep, 1), lbl(sep.AddDays(2), 2)}, m.DateSlotsFor("2학기", "국"))
            ' 창체 세부 과목은 나뉘지 않은 '창' 칸도 센다
            Assert.Equal({lbl(sep, 3), lbl(sep.AddDays(2), 1)}, m.DateSlotsFor("2학기", "자"))
            Assert.Equal({lbl(mar, 1)}, m.DateSlotsFor("1학기", "국"))
            ' DatesFor gives the same dates without the period part.
            Assert.Equal({mar.Month & "." & mar.ToString("dd")}, m.DatesFor("1학기", "국"))
            ' A subject with no slot gives an empty result, not an error.
            Assert.Empty(m.DateSlotsFor("2학기", "영"))
        Finally
            CleanUp()
        End Try
    End Sub

    <Fact>
    Public Sub OtherSchoolRelatedAreasOnly_LeavesRowsWithoutAMatchingKeyEmpty()
        EduEnv.Init(Hak, 2)
        Try
            SaveAnnualTimetable()
            SaveCurriculum("2학기", {"1. 재미있는 말", "1/10", "시 읽기", "인성교육"}, {"1. 재미있는 말", "2/10", "시 낭송하기", ""})
            ' 가져온 첫 줄은 '시 읽기'와 같은 줄(관련영역은 이미 찼다), 둘째 줄은 우리 시트에 없는 주제
            Dim rows = RowTable({({"1. 재미있는 말", "1/10", "시 읽기", "안전교육"}), ({"2. 다른 단원", "1/5", "그림 그리기", "환경교육"})})
            Using 닫개 = 대화닫기(), f As New EduCurriculumEditForm("2학기", "국")
                f.Show() : Application.DoEvents()
                ' MergeOtherSchoolRows is private and is invoked in the "관련영역만" mode, as rows from
                ' "다른 학교".
                GetType(EduCurriculumEditForm).GetMethod("MergeOtherSchoolRows", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                    Invoke(f, {rows, "관련영역만", "다른 학교"})
                Dim s = f.fpSpread.ActiveSheet
                ' Finds the first row whose column 31 equals the topic and reads its k1 column. A
                ' topic not in the sheet makes First throw.
                Dim k1 = Function(topic As String) CurriculumSeedBuilder.CurriCell(s, Enumerable.Range(0, s.RowCount).First(Function(r) CurriculumSeedBuilder.CurriCell(s, r, 31) = topic), CurriculumSeedBuilder.CurriSubjectColMap("k1"))
                ' The row already had 인성교육, and the imported 안전교육 must not overwrite it.
                Assert.Equal("인성교육", k1("시 읽기"))
                ' The imported "그림 그리기" matches no row, so "시 낭송하기" gets no area from it.
                Assert.Equal("", k1("시 낭송하기"))
                f.Close()
            End Using
        Finally
            CleanUp()
        End Try
    End Sub

    <Fact>
    Public Sub EditForm_ReopensTheSavedSemester_AndTheYearViewShowsBothSemesters()
        EduEnv.Init(Hak, 2)
        Try
            SaveAnnualTimetable()   ' 들어오기 검사(CurriculumEntryGuard)가 그냥 열게 한다
            SaveCurriculum("1학기", {"1. 봄", "1/8", "봄 노래 부르기", ""})
            SaveCurriculum("2학기", {"1. 재미있는 말", "1/10", "시 낭송하기", ""})
            ' 교육과정이 있으면 자동 채움은 덮어쓰지 않는다
            Assert.False(CurriculumSeedBuilder.AutoFillSubjectWebFirst(Hak, "2학기", "국", "국어", "", AppSettings.gYear))
            Using f As New EduCurriculumEditForm("2학기", "국")
                f.Show() : Application.DoEvents()
                Dim topics = Function() Enumerable.Range(0, f.fpSpread.ActiveSheet.RowCount).Select(Function(r) CurriculumSeedBuilder.CurriCell(f.fpSpread.ActiveSheet, r, 31)).ToList()
                Assert.Contains("시 낭송하기", topics()) : Assert.DoesNotContain("봄 노래 부르기", topics())
                f.SwitchSemester("연간")
                Dim year = topics()
                ' The range check also needs both topics present: if "시 낭송하기" is missing, the
                ' upper bound is -2 and the check fails.
                Assert.InRange(year.IndexOf("봄 노래 부르기"), 0, year.IndexOf("시 낭송하기") - 1)
                f.SwitchSemester("1학기")
                ' Switching back to 1학기 shows only that semester's rows.
                Assert.Contains("봄 노래 부르기", topics()) : Assert.DoesNotContain("시 낭송하기", topics())
                f.Close()
            End Using
        Finally
            CleanUp()
        End Try
    End Sub

    <Fact>
    Public Sub EditForm_SaveWhoseSubjectTableWriteFails_StaysUnsaved()
        EduEnv.Init(Hak, 2)
        Dim 고치기 = Sub(sql As String)
                      Using cn = EasyEduDb.GetConnection(), cmd As New System.Data.SQLite.SQLiteCommand(sql, cn) : cmd.ExecuteNonQuery() : End Using
                  End Sub
        Try
            SaveAnnualTimetable()
            SaveCurriculum("2학기", {"1. 재미있는 말", "1/10", "시 읽기", ""})
            Using 닫개 = 대화닫기(), f As New EduCurriculumEditForm("2학기", "국")
                f.Show() : Application.DoEvents()
                ' 교육과정 표에 비고 칸이 없는 DB — 과목 표에 적기가 실패한다
                고치기("ALTER TABLE 교육과정 RENAME COLUMN 비고 TO 옛비고")
                Try
                    ' The save reports failure and the form keeps its unsaved flag, so the edits
                    ' aren't treated as stored.
                    Assert.False(f.지금저장())
                    Assert.True(f.미저장있음())
                Finally
                    고치기("ALTER TABLE 교육과정 RENAME COLUMN 옛비고 TO 비고")
                End Try
                f.Close()
            End Using
        Finally
            CleanUp()
        End Try
    End Sub

    <Fact>
    Public Sub EditForm_IncreaseLesson_MovesTheRowAboveAnEventRowPastIt()
        EduEnv.Init(Hak, 2)
        Try
            SaveAnnualTimetable()
            SaveCurriculum("2학기", {"1. 재미있는 말", "1/4", "시 읽기", ""}, {"1. 재미있는 말", "2/4", "시 낭송하기", ""},
                           {"1. 재미있는 말", "3/4", "운동회", ""}, {"1. 재미있는 말", "4/4", "시 쓰기", ""})
            Using 닫개 = 대화닫기(), f As New EduCurriculumEditForm("2학기", "국")
                f.Show() : Application.DoEvents()
                Dim s = f.fpSpread.ActiveSheet
                Dim rowOf = Function(t As String) Enumerable.Range(0, s.RowCount).First(Function(r) CurriculumSeedBuilder.CurriCell(s, r, 31) = t)
                Dim ev = rowOf("운동회")
                ' 운동회 줄은 행사 줄: 시수증배에 밀리지 않는다
                s.Cells(ev, 0).ForeColor = AppSettings.ClrEventFg
                s.SetActiveCell(rowOf("시 읽기"), 31)
                ' 증배 runs with the active cell on the first lesson of the unit.
                f.btn증배.PerformClick()
                ' 행사 줄 바로 위의 '시 낭송하기'는 사라지지 않고 행사 줄 너머로 내려간다
                Assert.Equal("운동회", CurriculumSeedBuilder.CurriCell(s, ev, 31))
                ' The event row keeps its index, and the lesson that sat just above it now sits
                ' one row below it.
                Assert.Equal("시 낭송하기", CurriculumSeedBuilder.CurriCell(s, ev + 1, 31))
            End Using
        Finally
            CleanUp()
        End Try
    End Sub

    <Fact>
    Public Sub JeondamEditForm_BackAfterCuttingALesson_BringsTheLessonBack()
        EduEnv.Init(Hak, 2)
        Try
            Using 닫개 = 대화닫기(), f As New JeondamCurriculumForm()
                f.Show() : Application.DoEvents()
                Dim s = f.fpSpread.ActiveSheet
                ' Row 1 is the first editable row below the header row.
                Dim r = 1   ' 0행은 머리 줄
                s.Cells(r, 31).Value = "시 읽기"
                s.SetActiveCell(r, 31)
                ' 감축 clears the topic at the active cell's row.
                f.btn감축.PerformClick()
                Assert.Equal("", CurriculumSeedBuilder.CurriCell(s, r, 31))
                ' 오른쪽 단추 메뉴의 '되살리기 (뒤로)'는 감축 바로 전 상태로 — 지운 차시가 돌아온다
                GetType(JeondamCurriculumForm).GetMethod("UndoBackCommand", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, Nothing)
                Assert.Equal("시 읽기", CurriculumSeedBuilder.CurriCell(s, r, 31))
            End Using
        Finally
            CleanUp()
        End Try
    End Sub

    <Fact>
    Public Sub ChangcheSummary_DatesJanuaryWeeksInTheNextYear_InTheFirstSemesterToo()
        EduEnv.Init(Hak, 2)
        Try
            ' 학년도 이듬해 1월 첫 월요일 주 — 연간시간표는 두 학기를 모두 담는다
            Dim jan As New Date(CInt(AppSettings.gYear) + 1, 1, 1)
            While jan.DayOfWeek <> DayOfWeek.Monday : jan = jan.AddDays(1) : End While
            ' The timetable holds only this January week, with "창" in Monday slot 1, saved under
            ' the current school year.
            EasyEduDb.Save연간시간표2(Hak, 2, "연간", AppSettings.gYear, "", "{""weeks"":[" & Week(1, jan, Day("창"), Day(), Day(), "") & "]}")
            Using 닫개 = 대화닫기(), f As New EduCurriculumEditForm("1학기", "종")
                f.Show() : Application.DoEvents()
                ' The first-semester form must still date it in the next year. The row-header
                ' label has no zero padding, for example "1.5(월)-1" when the Monday is the 5th.
                Assert.Equal(jan.Month & "." & jan.Day & "(월)-1", f.fpSpread.ActiveSheet.RowHeader.Cells(1, 0).Value)
            End Using
        Finally
            CleanUp()
        End Try
    End Sub

    <Fact>
    Public Sub PubMaster_SavedAfterAServerLoad_KeepsTheLocalHomepageAndMemo()
        EduEnv.Init(Hak, 2)
        Dim 연도 = AppSettings.gYear
        ' the web list holds 미래엔 for grade 5 사회; the local cache row also has its homepage and memo
        Assert.True(EduApiClient.GumMasterSave(연도, "sampleuser5사", New List(Of String) From {"미래엔"}))
        EasyEduDb.Save검인정마스터(Hak, "1학기", "사", "미래엔", 연도, 1, "https://book.example", "지도서 있음")
        Try
            ' The variable is cleared in Finally so other tests run without it.
            Environment.SetEnvironmentVariable("LANLENIX_FORCE_HQ", "1")
            Using 닫개 = 대화닫기(엔터:=True), f As New PubMasterManageForm()
                f.Show() : Application.DoEvents()
                ' Saving after the form has loaded from the server must not wipe the local
                ' homepage and memo.
                f.btnSave.PerformClick()
            End Using
            Dim row = EasyEduDb.Get검인정마스터(Hak, "1학기", "사", 연도).Rows(0)
            Assert.Equal("https://book.example", row("홈페이지"))
            Assert.Equal("지도서 있음", row("메모"))
        Finally
            Environment.SetEnvironmentVariable("LANLENIX_FORCE_HQ", Nothing)
            ' Rows for both semesters are deleted, so nothing stays for grade 5 사회.
            For Each 학기 In {"1학기", "2학기"} : EasyEduDb.Delete검인정마스터(Hak, 학기, "사", "미래엔", 연도) : Next
        End Try
    End Sub

    <Fact>
    Public Sub Sisupyo_UnsplitChangcheCountsInTheCheck_SoNoMismatchWarning()
        EduEnv.Init(Hak, 2)
        Try
            SaveAnnualTimetable()   ' 2학기 주에 '자' 한 칸과 영역 없는 '창' 한 칸
            Dim 경고 As Integer = 0
            ' Each tick closes every open modal form and counts it, so any warning dialog raised
            ' while the form is built shows up in 경고.
            Using t As New Timer With {.Interval = 150}
                AddHandler t.Tick, Sub()
                                       For Each m In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                                           경고 += 1 : m.Close()
                                       Next
                                   End Sub
                t.Start()
                Using f As New SisupyoForm()
                    ' From the September week, one "자" slot plus one unsplit "창" slot gives 1 + 1
                    ' = 2.
                    Assert.Equal("2", f.Spread2ForExport.ActiveSheet.Cells(2, 24).Text)   ' 창합 = 자 + 창
                End Using
            End Using
            ' No modal window may have opened, so the check found no mismatch.
            Assert.Equal(0, 경고)
        Finally
            CleanUp()
        End Try
    End Sub

    <Fact>
    Public Sub OtherSchoolSamples_BusyWindowsCancelButton_IsWhatTheUserClicks_AndStopsTheJob()
        Dim 맞은것 As String = ""
        Using t As New Timer With {.Interval = 150}
            AddHandler t.Tick, Sub()
                                   For Each m In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                                       Dim 취소 = m.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text = "취소")
                                       ' the user clicks the middle of the 취소 button
                                       Dim 맞은 = If(취소 Is Nothing, Nothing, m.GetChildAtPoint(New Point(취소.Left + 취소.Width \ 2, 취소.Top + 취소.Height \ 2)))
                                       맞은것 = If(맞은 Is Nothing, "(없음)", 맞은.GetType().Name)
                                       ' Clicks only when the hit control is the button itself;
                                       ' otherwise the window is closed and the recorded name
                                       ' fails the first assert.
                                       If 맞은 Is 취소 AndAlso 취소 IsNot Nothing Then 취소.PerformClick() Else m.Close()
                                   Next
                               End Sub
            t.Start()
            ' as RelatedAreaMapperForm runs its 다른학교 샘플 fetch: cancellable, the job checks Cancelled at each step
            Dim 끝남 = Utils.EduBusy.Run(Nothing, "다른학교 샘플", Sub(ctx)
                                                          Dim sw = Diagnostics.Stopwatch.StartNew()
                                                          ' The job runs until it is cancelled or 4 s pass,
                                                          ' reporting a step every 50 ms so a cancel is
                                                          ' noticed quickly.
                                                          Do Until ctx.Cancelled OrElse sw.ElapsedMilliseconds > 4000
                                                              ctx.Step("샘플 받는 중") : Threading.Thread.Sleep(50)
                                                          Loop
                                                      End Sub, True)
            Assert.Equal("Button", 맞은것)
            ' The centre hit was a Button, and Run returns False because the job was cancelled
            ' before it finished.
            Assert.False(끝남)
        End Using
    End Sub
End Class
