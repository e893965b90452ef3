' Loads weekly lesson plans by reading a stored annual timetable JSON from EasyEduDb, picking one
' week out of it, and layering defaults onto its cells. For class and grade plans,
' LoadWeekInternal first fills missing week dates from the school calendar. It then applies fixed
' lessons, then curriculum rows chosen by a running per-subject lesson count, then per-week saved
' overrides, so each later layer can replace what an earlier one wrote. For Jeondam plans those
' layers are skipped: ApplyJeondamCurriculumDefaults counts per class and subject instead and
' marks grade event days. The week-range loaders share the same semester filter and calendar-based
' date filling, and most database steps catch their own exceptions and fall back to empty data.
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Modules.Weekly

    ''' <summary>
    '''   주간계획서 데이터 읽기/쓰기
    ''' </summary>
    Public Class WeeklyPlanRepository

        ''' <summary>특정 주차 데이터 로드</summary>
        Public Function LoadWeek(haknyun As Integer, ban As Integer, hakki As String,
                             year As String, weekNumber As Integer) As WeeklyPlanData
            ' 기본 로드 후 교육과정5 + 고정시간2 자동 반영
            Return LoadWeekInternal(haknyun, ban, hakki, year, weekNumber, isGradeCommon:=False)
        End Function

        ''' <summary>
        '''   전담 주간계획 로드 (전담 교사의 연간시간표2에서 해당 주차 추출)
        ''' </summary>
        Public Function LoadWeekForJeondam(jeondamTeacher As String,
                                             haknyun As Integer, ban As Integer,
                                             hakki As String, year As String,
                                             weekNumber As Integer) As WeeklyPlanData
            ' Passing jsonOverride as Nothing makes LoadWeekInternal fetch the teacher's JSON
            ' itself and apply the 학기의주 filter. skipDefaults sends it down the Jeondam counting
            ' path instead of the fixed-lesson, curriculum and override layers. Because haknyun
            ' and ban are passed on, the per-week Jeondam progress overrides are read there when
            ' both are positive.
            Return LoadWeekInternal(haknyun, ban, hakki, year, weekNumber,
                                   isGradeCommon:=False, jeondamTeacher:=jeondamTeacher,
                                   jsonOverride:=Nothing, skipDefaults:=True)
        End Function

        ''' <summary>
        '''   전담 주간계획 전체 주차 로드 (전담 JSON의 모든 주차)
        ''' </summary>
        Public Function LoadJeondamAllWeeks(jeondamTeacher As String,
                                             haknyun As Integer, ban As Integer,
                                             hakki As String, year As String) As List(Of WeeklyPlanData)
            ' Stays "" when nothing is found, which ends the method with an empty list.
            Dim json As String = ""
            Try
                ' A teacher name is looked up directly. The class-based search below runs only
                ' when no name was given, so a named teacher with no stored JSON yields an empty
                ' list rather than a search.
                If jeondamTeacher <> "" Then json = EasyEduDb.GetJeondamTeacher(jeondamTeacher, hakki, year)

                ' 교사명이 없으면 학급 과목명으로 검색
                If String.IsNullOrEmpty(json) AndAlso jeondamTeacher = "" Then
                    json = FindJeondamJsonForClass(haknyun, ban, hakki, year)
                End If
            Catch ex As Exception
                ' Any database failure is logged and treated the same as no JSON.
                Debug.WriteLine("LoadJeondamAllWeeks 오류: " & ex.Message)
            End Try
            If String.IsNullOrEmpty(json) Then Return New List(Of WeeklyPlanData)()
            ' Unlike LoadWeekInternal, these weeks are not passed through 학기의주, so every week in
            ' the JSON is returned, whatever the hakki.
            Return WeeklyPlanService.ParseAllWeeks(json)
        End Function

        ''' <summary>
        '''   학년·반에 해당하는 전담 JSON 찾기 (DB에서 과목 유무로 매칭).
        '''   1) 선택한 학기  2) 연간 학기 순서로 검색
        ''' </summary>
        Private Function FindJeondamJsonForClass(haknyun As Integer, ban As Integer,
                                                  hakki As String, year As String) As String
            ' 선택한 학기 → 연간 순서로 DB 검색
            Try
                ' Each pair's Item2 is the JSON handed to FindSubjectInJson. The first teacher
                ' whose JSON yields a non-empty subject for this haknyun and ban wins, so the
                ' order returned by GetAllJeondamTeachers decides between several matches.
                For Each pair In EasyEduDb.GetAllJeondamTeachers(hakki, year)
                    If DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamCell.FindSubjectInJson(pair.Item2, haknyun, ban) <> "" Then Return pair.Item2
                Next
                ' When the chosen hakki finds nothing, the 연간 records are searched the same way.
                ' This pass is skipped when hakki already is 연간, since it would repeat the first.
                If hakki <> "연간" Then
                    For Each pair In EasyEduDb.GetAllJeondamTeachers("연간", year)
                        If DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamCell.FindSubjectInJson(pair.Item2, haknyun, ban) <> "" Then Return pair.Item2
                    Next
                End If
            Catch
            End Try

            ' Reached when no teacher matched or a lookup threw, because the empty Catch swallows
            ' errors. Callers treat "" as no data.
            Return ""
        End Function

        ''' <summary>
        '''   학년/반에 해당하는 전담 과목을 찾고, 해당 주차 데이터 반환
        ''' </summary>
        Public Function LoadWeekForJeondamByClass(haknyun As Integer, ban As Integer,
                                                   hakki As String, year As String,
                                                   weekNumber As Integer) As WeeklyPlanData
            Dim json As String = ""
            Try
                ' Any error leaves json as "", never Nothing.
                json = FindJeondamJsonForClass(haknyun, ban, hakki, year)
            Catch ex As Exception
                Debug.WriteLine("LoadWeekForJeondamByClass 오류 (DB): " & ex.Message)
            End Try
            ' Because json is "" rather than Nothing when no match exists, LoadWeekInternal still
            ' takes it as an override: it reads nothing more from the database and returns a bare
            ' WeeklyPlanData. When JSON is found, the 학기의주 filter is skipped, because jsonOverride
            ' is not Nothing.
            Return LoadWeekInternal(haknyun, ban, hakki, year, weekNumber, isGradeCommon:=False, jsonOverride:=json, skipDefaults:=True)
        End Function

        ''' <summary>
        '''   학년/반에 해당하는 전담 JSON의 주차 범위 목록 반환
        ''' </summary>
        Public Function LoadWeekRangesForJeondamByClass(haknyun As Integer, ban As Integer,
                                               hakki As String, year As String) As List(Of WeekRange)
            Dim json As String = ""
            Try
                json = FindJeondamJsonForClass(haknyun, ban, hakki, year)
            Catch ex As Exception
                Debug.WriteLine("LoadWeekRangesForJeondamByClass 오류 (DB): " & ex.Message)
            End Try
            ' ParseWeekRanges receives whatever was found, possibly "". These ranges are not
            ' passed through 학기의주, unlike LoadWeekRanges and the other range loaders.
            Dim result = WeeklyPlanService.ParseWeekRanges(json)
            ' Ranges without StartMd get dates computed from the school calendar by their position
            ' in the list.
            FillEmptyWeekRangesFromHaksa(result, haknyun, hakki, year)
            Return result
        End Function

        ''' <summary>전체학년 주간계획 로드</summary>
        Public Function LoadWeekForGrade(haknyun As Integer, hakki As String,
                             year As String, weekNumber As Integer,
                             Optional ban As Integer = 0) As WeeklyPlanData
            ' 전체학년도: 연간 공통 주간 데이터 (주간override 미반영)
            ' ban 지정 시 해당 반 기준, 기본값 0(전체학년)
            Return LoadWeekInternal(haknyun, ban, hakki, year, weekNumber, isGradeCommon:=True)
        End Function

        ''' <summary>
        '''   주간계획 로드 내부 (전체학년/기존형태 모두 지원)
        ''' </summary>
        Private Function LoadWeekInternal(haknyun As Integer, ban As Integer,
                             hakki As String, year As String,
                             weekNumber As Integer, isGradeCommon As Boolean,
                             Optional jeondamTeacher As String = "",
                             Optional jsonOverride As String = Nothing,
                             Optional skipDefaults As Boolean = False) As WeeklyPlanData
            ' The JSON source is chosen in this order: an explicit override, then a Jeondam
            ' teacher's timetable, then the grade-wide timetable, then the class timetable with
            ' its 연간 fallback.
            Dim json As String = ""

            ' Any non-Nothing override, including "", bypasses every database read in this branch.
            If jsonOverride IsNot Nothing Then
                json = jsonOverride
            Else
                Try
                    If jeondamTeacher <> "" Then
                        ' 전담 교사: 해당 교사의 연간시간표2 사용
                        json = EasyEduDb.GetJeondamTeacher(jeondamTeacher, hakki, year)
                    ElseIf isGradeCommon Then
                        ' 전체학년: 학년 전체 공통 연간시간표
                        json = EasyEduDb.Get연간시간표2ForGrade(haknyun, hakki, year)
                        ' Grade JSON for a term falls back to the 연간 record. The 학기의주 filter below
                        ' then keeps only the weeks of the requested term.
                        If String.IsNullOrEmpty(json) AndAlso hakki <> "연간" Then json = EasyEduDb.Get연간시간표2ForGrade(haknyun, "연간", year)
                    Else
                        ' 기존형태: 본담 연간시간표2 (특정 반)
                        json = GetYearJson(haknyun, ban, hakki, year)
                    End If

                Catch ex As Exception
                    ' A failed read is logged and leaves json empty, which produces the bare
                    ' result below.
                    Debug.WriteLine("LoadWeek 오류 (DB): " & ex.Message)
                End Try
            End If

            If String.IsNullOrEmpty(json) Then
                ' With no JSON, the caller still gets an object carrying the requested keys and no
                ' parsed lessons, and none of the Apply steps run.
                Return New WeeklyPlanData With {
                .Haknyun = haknyun, .Ban = ban, .Hakki = hakki,
                .Year = year, .WeekNumber = weekNumber,
                .IsGradeCommon = isGradeCommon}
            End If

            Dim allWeeks = WeeklyPlanService.ParseAllWeeks(json)
            ' The semester filter runs only on JSON this method fetched. For example, with hakki
            ' 2학기, a week whose StartMd falls in April is dropped, so the WeekNumber lookup finds
            ' the 2학기 week with that number and not the 1학기 one. The filtered list is also what
            ' the curriculum steps count earlier weeks from.
            If jsonOverride Is Nothing Then allWeeks = allWeeks.Where(Function(w) 학기의주(w.StartMd, hakki)).ToList()

            ' Only the first week carrying the requested number is used.
            Dim weekData = allWeeks.FirstOrDefault(Function(w) w.WeekNumber = weekNumber)

            ' A week number absent from the filtered list yields the same bare object as missing
            ' JSON.
            If weekData Is Nothing Then
                Return New WeeklyPlanData With {
                .Haknyun = haknyun, .Ban = ban, .Hakki = hakki,
                .Year = year, .WeekNumber = weekNumber,
                .IsGradeCommon = isGradeCommon}
            End If

            ' 필터링 파라미터 세팅 (절대 날짜 계산에 필요)
            weekData.Haknyun = haknyun
            ' These are set before any Apply step. ApplyFixedLessons reads weekData.Haknyun and
            ' Hakki, and ApplyCurriculumDefaults reads Haknyun, Ban, Year and Hakki from the
            ' object rather than from parameters.
            weekData.Ban = ban
            weekData.Hakki = hakki
            weekData.Year = year
            weekData.IsGradeCommon = isGradeCommon

            ' StartMd/EndMd 보정 (교육과정 주차 시작 날짜를 DB에 저장하지 않아도 계산)
            If String.IsNullOrEmpty(weekData.StartMd) OrElse String.IsNullOrEmpty(weekData.EndMd) Then
                ' Dates come from the calendar start. For week 3, the start is the first Monday
                ' plus 14 days, and the end is four days after that.
                Dim computedMon = ComputeWeekMonday(haknyun, hakki, year, weekNumber)
                ' Nothing for a DateTime is its default value, which ComputeWeekMonday returns
                ' when the calendar has no usable start. The dates then stay empty, and
                ' ApplyFixedLessons returns early.
                If computedMon <> Nothing Then
                    Dim computedSun = computedMon.AddDays(4)
                    ' Both dates are written as unpadded "M.d", the form that MondayOf and
                    ' ComputeWeekStart split on the dot.
                    weekData.StartMd = computedMon.Month & "." & computedMon.Day
                    weekData.EndMd = computedSun.Month & "." & computedSun.Day
                End If
            End If

            If skipDefaults Then
                ' 전담: 전담 JSON 데이터 기준으로 누적차시/행사일 반영, 본담 기본값 미반영
                Try
                    ' Jeondam path only. A failure is logged, and the week keeps whatever this
                    ' step had filled before throwing.
                    ApplyJeondamCurriculumDefaults(weekData, allWeeks, hakki, year, jeondamTeacher, haknyun, ban)
                Catch ex As Exception
                    Debug.WriteLine("ApplyJeondamCurriculumDefaults 오류: " & ex.Message)
                End Try
            End If

            ' 고정시간2 (교원명확인 — 수정 가능) 자동 반영 (전담에서 제외)
            If Not skipDefaults Then
                Try
                    ' Fixed lessons run before curriculum defaults. Those defaults then leave
                    ' IsFixed cells' contents alone but still count them. A ban of 0 (grade view)
                    ' is passed as -1.
                    ApplyFixedLessons(weekData, year, If(ban > 0, ban, -1))
                Catch ex As Exception
                    Debug.WriteLine("ApplyFixedLessons 오류: " & ex.Message)
                End Try
            End If

            ' 교육과정5 자동 반영 (전담에서 제외)
            If Not skipDefaults Then
                Try
                    ' Runs for both class and grade plans. In the grade view, IsGradeCommon turns
                    ' off override-aware counting inside.
                    ApplyCurriculumDefaults(weekData, allWeeks, haknyun, ban, hakki, year)
                Catch ex As Exception
                    Debug.WriteLine("ApplyCurriculumDefaults 오류: " & ex.Message)
                End Try
            End If

            ' 주간override 적용 (전담/전체학년에서 제외)
            If Not skipDefaults AndAlso Not isGradeCommon AndAlso WeeklyMode.Is기존형태() Then
                Try
                    ' Overrides run last, so a saved cell replaces both fixed-lesson and
                    ' curriculum content. They apply only to a single-class, non-Jeondam plan when
                    ' WeeklyMode.Is기존형태() holds.
                    ApplyWeekOverride(weekData, ban, hakki, year, weekNumber)
                Catch ex As Exception
                    Debug.WriteLine("ApplyWeekOverride 오류: " & ex.Message)
                End Try
            End If

            ' The same object came out of allWeeks, so the defaults above changed that list's
            ' entry as well.
            Return weekData
        End Function

        ''' <summary>
        '''   주간override가 있으면 원본 로드 후 셀 덮어쓰기
        ''' </summary>
        Private Sub ApplyWeekOverride(weekData As WeeklyPlanData, ban As Integer, hakki As String, year As String, weekNumber As Integer)
            ' Override rows are keyed by weekData.Haknyun, the given ban, hakki and weekNumber.
            ' Each row names a day by its name plus a period.
            Dim dt = EasyEduDb.Get주간override(weekData.Haknyun, ban, hakki, year, weekNumber)
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return
            For Each row As DataRow In dt.Rows
                Dim dayIndex As Integer = WeeklyMode.DayNameToIndex(Convert.ToString(row("요일")))
                Dim period As Integer = Convert.ToInt32(If(IsDBNull(row("교시")), 0, row("교시")))
                ' Rows whose day name does not map, or whose period is null or not positive, are
                ' skipped.
                If dayIndex < 0 OrElse period <= 0 Then Continue For
                Dim lesson = weekData.GetLesson(dayIndex, period)
                ' Slots outside this week's grid have no lesson cell and are ignored.
                If lesson Is Nothing Then Continue For
                ' 비움 = 1 marks a cleared slot. A null 비움 counts as not cleared.
                Dim isEmpty As Boolean = Not IsDBNull(row("비움")) AndAlso Convert.ToInt32(row("비움")) = 1
                If isEmpty Then
                    ' A cleared slot loses every text field and its IsFixed flag, so the cell then
                    ' reads as a blank, editable cell.
                    lesson.SubjectCode = "" : lesson.SubjectName = ""
                    lesson.UnitName = "" : lesson.LearningContent = ""
                    lesson.Chasi = "" : lesson.Page = "" : lesson.Material = ""
                    lesson.Note = "" : lesson.IsFixed = False
                Else
                    ' The subject code is replaced only when the row has one. The other fields are
                    ' written even when blank, so a saved blank replaces any default text.
                    Dim code As String = Convert.ToString(row("과목코드"))
                    If code <> "" Then lesson.SubjectCode = code
                    lesson.SubjectName = Convert.ToString(row("과목"))
                    lesson.UnitName = Convert.ToString(row("단원명"))
                    lesson.LearningContent = Convert.ToString(row("학습내용"))
                    lesson.Chasi = Convert.ToString(row("차시"))
                    lesson.Page = Convert.ToString(row("쪽수"))
                    lesson.Material = Convert.ToString(row("준비물"))
                    ' A non-empty saved material is flagged as user-entered. Both curriculum
                    ' appliers skip materials carrying this flag.
                    lesson.MaterialIsUser = (lesson.Material <> "")
                    lesson.Note = Convert.ToString(row("비고"))
                    ' Every non-cleared override cell is marked fixed.
                    lesson.IsFixed = True
                End If
            Next
        End Sub

        ''' <summary>연간시간표2 JSON 읽기 (해당 반 → 연간 fallback)</summary>
        Private Function GetYearJson(haknyun As Integer, ban As Integer, hakki As String, year As String) As String
            Dim json As String = ""
            Try
                ' Reads the class timetable for the requested hakki first.
                json = EasyEduDb.Get연간시간표2(haknyun, ban, hakki, year)
                ' An empty term record falls back to the 연간 record. Callers that need one term
                ' filter its weeks with 학기의주.
                If String.IsNullOrEmpty(json) AndAlso hakki <> "연간" Then
                    json = EasyEduDb.Get연간시간표2(haknyun, ban, "연간", year)
                End If
            Catch ex As Exception
                ' Read errors are logged and return "", which parses to no weeks or ranges.
                Debug.WriteLine("연간시간표2 읽기 오류: " & ex.Message)
            End Try
            Return json
        End Function

        ''' <summary>
        '''   연간 JSON은 두 학기의 주를 함께 담고 주차 번호가 학기마다 1부터 다시 시작한다:
        '''   1학기는 3~7월, 2학기는 그 밖의 달에 시작하는 주만 남긴다 (날짜 없는 주는 둔다).
        ''' </summary>
        Private Shared Function 학기의주(startMd As String, hakki As String) As Boolean
            ' Only 1학기 and 2학기 are filtered. 연간 and any other hakki keep every week.
            If hakki <> "1학기" AndAlso hakki <> "2학기" Then Return True
            ' ParseMonthDay's value divided by 100 is taken as the month. For example, 902 gives
            ' 9, which is kept only for 2학기, and 415 gives 4, which is kept only for 1학기.
            Dim m As Integer = WeeklyPlanService.ParseMonthDay(startMd) \ 100
            ' A month of 0 or less keeps the week in either term, so weeks without a readable
            ' StartMd survive to be filled from the calendar.
            If m <= 0 Then Return True
            ' Two Booleans are compared: the week is kept when "starts in March through July" and
            ' "term is 1학기" are both true or both false.
            Return (m >= 3 AndAlso m <= 7) = (hakki = "1학기")
        End Function

        ''' <summary>주차 범위 목록</summary>
        Public Function LoadWeekRanges(haknyun As Integer, ban As Integer,
                                        hakki As String, year As String) As List(Of WeekRange)
            ' GetYearJson already falls back to 연간 and returns "" on failure.
            Dim json = GetYearJson(haknyun, ban, hakki, year)
            Dim result = WeeklyPlanService.ParseWeekRanges(json).Where(Function(w) 학기의주(w.StartMd, hakki)).ToList()
            ' Filling runs after filtering, so a missing date is computed from the range's
            ' position in the filtered list.
            FillEmptyWeekRangesFromHaksa(result, haknyun, hakki, year)
            Return result
        End Function

        ''' <summary>전담 주차 범위 (전담 교사 연간시간표2에서)</summary>
        Public Function LoadWeekRangesForJeondam(jeondamTeacher As String,
                                                  haknyun As Integer, ban As Integer,
                                                  hakki As String, year As String) As List(Of WeekRange)
            Dim json As String = ""
            Try
                ' Only the teacher's record for the given hakki is read. There is no 연간 fallback
                ' here, unlike the grade and class loaders.
                json = EasyEduDb.GetJeondamTeacher(jeondamTeacher, hakki, year)
            Catch ex As Exception
                Debug.WriteLine("LoadWeekRangesForJeondam 오류 (DB): " & ex.Message)
            End Try
            ' The teacher's ranges get the same semester filter as the class ranges.
            Dim result = WeeklyPlanService.ParseWeekRanges(json).Where(Function(w) 학기의주(w.StartMd, hakki)).ToList()
            FillEmptyWeekRangesFromHaksa(result, haknyun, hakki, year)
            Return result
        End Function

        ''' <summary>전체학년 주차 범위 (해당 학년 전체 공통)</summary>
        Public Function LoadWeekRangesForGrade(haknyun As Integer, hakki As String, year As String) As List(Of WeekRange)
            Dim json As String = ""
            Try
                json = EasyEduDb.Get연간시간표2ForGrade(haknyun, hakki, year)
                ' Like LoadWeekInternal's grade branch: an empty term record falls back to 연간, and
                ' the filter below keeps the requested term's weeks.
                If String.IsNullOrEmpty(json) AndAlso hakki <> "연간" Then json = EasyEduDb.Get연간시간표2ForGrade(haknyun, "연간", year)
            Catch ex As Exception
                Debug.WriteLine("LoadWeekRangesForGrade 오류 (DB): " & ex.Message)
            End Try
            ' A failed read leaves json "" and yields an empty list, which the fill step ignores.
            Dim result = WeeklyPlanService.ParseWeekRanges(json).Where(Function(w) 학기의주(w.StartMd, hakki)).ToList()
            FillEmptyWeekRangesFromHaksa(result, haknyun, hakki, year)
            Return result
        End Function

        ''' <summary>
        '''   StartMd가 비어 있는 주에 대해 학사일정의 시업식 날짜에서 StartMd/EndMd를 계산해 채워준다.
        ''' </summary>
        Private Sub FillEmptyWeekRangesFromHaksa(list As List(Of WeekRange),
                                                  haknyun As Integer, hakki As String, year As String)
            ' Nothing to do for a missing or empty list.
            If list Is Nothing OrElse list.Count = 0 Then Return
            ' The calendar is read only if at least one range lacks StartMd.
            Dim needFill As Boolean = False
            For Each wr In list
                If String.IsNullOrEmpty(wr.StartMd) Then
                    needFill = True : Exit For
                End If
            Next
            If Not needFill Then Return

            ' An unreadable calendar leaves every empty range as it was.
            Dim firstMonday As DateTime = ComputeFirstWeekMonday(haknyun, hakki, year)
            If firstMonday = Nothing Then Return

            For i = 0 To list.Count - 1
                If String.IsNullOrEmpty(list(i).StartMd) Then
                    ' The offset uses the position i, not a stored week number. For example, the
                    ' third entry (i = 2) gets the first Monday plus 14 days.
                    Dim mon = firstMonday.AddDays(i * 7)
                    ' The end date is four days after that Monday.
                    Dim sun = mon.AddDays(4)
                    ' Ranges that already have StartMd are left untouched, and both new dates use
                    ' unpadded "M.d".
                    list(i).StartMd = mon.Month & "." & mon.Day
                    list(i).EndMd = sun.Month & "." & sun.Day
                End If
            Next
        End Sub

        ''' <summary>학사일정에서 1학기/2학기 시작 날짜를 읽어 해당 주의 월요일 반환</summary>
        Private Function ComputeFirstWeekMonday(haknyun As Integer, hakki As String, year As String) As DateTime
            Try
                ' The calendar table is read for haknyun. With no rows, there is no start date.
                Dim dt = EasyEduDb.Get학사일정(haknyun)
                If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing

                ' Any hakki containing "2" uses the second-term labels. All others, 연간 included,
                ' use the first-term labels.
                Dim labels As String() = If(hakki.Contains("2"),
                        New String() {"2학기시작", "여름개학", "개학식"},
                        New String() {"시업식", "입학식", "1학기시작"})

                ' Labels are tried in array order, and for each label every row is scanned, so an
                ' earlier label wins over an earlier row.
                For Each label In labels
                    For Each rowSch As DataRow In dt.Rows
                        Dim itemName = rowSch("항목명").ToString()
                        ' A label matches as a substring of 항목명. A row whose 날짜 does not parse is
                        ' passed over for the next row.
                        If itemName.Contains(label) Then
                            Dim dateStr = rowSch("날짜").ToString()
                            Dim rowDate As DateTime
                            If TryParseFullDate(dateStr, rowDate) Then
                                ' (DayOfWeek - 1 + 7) Mod 7 counts days since Monday. Wednesday
                                ' (3) gives 2, and Sunday (0) gives 6, so a Sunday start moves
                                ' back to the Monday before it.
                                Dim mondayOffset = (CInt(rowDate.DayOfWeek) - 1 + 7) Mod 7
                                Return rowDate.AddDays(-mondayOffset)
                            End If
                        End If
                    Next
                Next
            Catch ex As Exception
                ' Errors are logged and end the search with no date.
                Debug.WriteLine("ComputeFirstWeekMonday 오류: " & ex.Message)
            End Try
            ' The DateTime default (Nothing) signals that no start was found. Callers compare the
            ' result against Nothing.
            Return Nothing
        End Function

        ''' <summary>선택한 주차의 월요일 날짜 반환 (첫 주 월요일 + (주차-1) x 7일)</summary>
        Private Function ComputeWeekMonday(haknyun As Integer,
                                            hakki As String, year As String,
                                            weekNumber As Integer) As DateTime
            ' The first Monday is recomputed from the calendar on each call.
            Dim firstMonday = ComputeFirstWeekMonday(haknyun, hakki, year)
            If firstMonday = Nothing Then Return Nothing
            ' Week n starts (n - 1) × 7 days after the first Monday. Week 1 is the first Monday
            ' itself, and week 4 is 21 days later.
            Return firstMonday.AddDays((weekNumber - 1) * 7)
        End Function

        ''' <summary>
        '''   고정시간2(교원명확인) 데이터를 주간표에 자동 반영
        ''' </summary>
        Private Sub ApplyFixedLessons(weekData As WeeklyPlanData, year As String, Optional ban As Integer = -1)
            ' Nothing is applied to a week without lessons or without both dates, because rows are
            ' placed by comparing their dates with the week's range.
            If weekData.Lessons.Count = 0 Then Return
            If String.IsNullOrEmpty(weekData.StartMd) OrElse String.IsNullOrEmpty(weekData.EndMd) Then Return

            Dim dt As DataTable
            Try
                ' ban is -1 when the caller has no class. Any query error skips fixed lessons
                ' without a log entry.
                dt = EasyEduDb.Get교과고정시간(weekData.Haknyun, weekData.Hakki, year, ban)
            Catch
                Return
            End Try

            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return

            ' 해당 주의 MD 범위
            Dim weekStart = WeeklyPlanService.ParseMonthDay(weekData.StartMd)
            Dim weekEnd = WeeklyPlanService.ParseMonthDay(weekData.EndMd)
            ' An unreadable bound stops the whole step.
            If weekStart <= 0 OrElse weekEnd <= 0 Then Return

            For Each r As DataRow In dt.Rows
                ' A null 날짜 becomes "" here, and ToString of a DBNull value also gives "".
                Dim dateStr = If(r("날짜"), "").ToString()
                Dim period As Integer = 0
                ' A missing or non-numeric 교시 leaves period at 0, which the next line skips.
                Try : period = Convert.ToInt32(r("교시")) : Catch : End Try
                If dateStr = "" OrElse period <= 0 Then Continue For

                ' 날짜가 이번 주 범위 안인지 빠르게 체크
                Dim md = ExtractMonthDayInt(dateStr) ' MMdd 숫자
                If md <= 0 Then Continue For
                ' A row belongs to this week when its number lies within the bounds, inclusive.
                ' For example, 318 is inside 316–320.
                If md < weekStart OrElse md > weekEnd Then Continue For

                ' 요일로 DayIndex 결정
                Dim dayName = If(r("요일"), "").ToString()
                ' A stated day name wins. The weekday is derived from the date only when the name
                ' does not map.
                Dim dayIdx = WeeklyPlanData.GetDayIndex(dayName)

                If dayIdx < 0 Then
                    ' 요일 미기재 → 날짜에서 계산
                    Dim dt2 As DateTime
                    If TryParseFullDate(dateStr, dt2) Then
                        ' Monday maps to 0 through Saturday at 5. Sunday gives 6 and is skipped.
                        dayIdx = (CInt(dt2.DayOfWeek) - 1 + 7) Mod 7
                        If dayIdx > 5 Then Continue For ' 일요일 제외
                    Else
                        ' A row with neither a usable day name nor a parseable full date is
                        ' dropped.
                        Continue For
                    End If
                End If

                Dim lesson = weekData.GetLesson(dayIdx, period)
                ' Periods beyond the week's grid have no cell.
                If lesson Is Nothing Then Continue For

                ' 원본 과목과 고정시간 과목이 다르면 스킵 (부적합 셀)
                Dim fixedSubject = If(r("단원명"), "").ToString()
                Dim fixedContent = If(r("학습내용"), "").ToString()
                Dim fixedCode = If(r("과목코드"), "").ToString()

                ' 과목 매칭: 과목코드가 있으면 원본 과목코드와 비교
                If fixedCode <> "" AndAlso Not String.IsNullOrEmpty(lesson.SubjectCode) AndAlso
                       lesson.SubjectCode <> fixedCode Then
                    ' A fixed row with a code applies only to a cell whose code matches or that
                    ' has no code yet. Rows without a code apply to whatever cell is in the slot.
                    Continue For
                End If

                ' 고정시간 데이터 덮어쓰기 (주간 고정)
                If fixedSubject <> "" Then lesson.UnitName = fixedSubject
                If fixedContent <> "" Then lesson.LearningContent = fixedContent
                ' An uncoded cell takes the row's code and the name ToSubjectName derives from it.
                ' A cell that already has a code keeps its code and name.
                If fixedCode <> "" AndAlso String.IsNullOrEmpty(lesson.SubjectCode) Then
                    lesson.SubjectCode = fixedCode
                    lesson.SubjectName = WeeklyPlanService.ToSubjectName(fixedCode)
                End If

                ' 고정시간2의 차시/쪽수/준비물/비고 반영
                Dim fChasi = ColStr(r, "차시")
                Dim fPage = ColStr(r, "쪽수")
                Dim fMat = ColStr(r, "준비물")
                Dim fNote = ColStr(r, "비고")
                If fChasi <> "" Then lesson.Chasi = fChasi
                If fPage <> "" Then lesson.Page = fPage
                ' In a single-line If, statements joined by a colon all belong to the Then part,
                ' so MaterialIsUser is set only when fMat is non-empty.
                If fMat <> "" Then lesson.Material = fMat : lesson.MaterialIsUser = True
                If fNote <> "" Then lesson.Note = fNote

                ' The cell is marked fixed even if the row supplied no non-blank values.
                ' ApplyCurriculumDefaults then counts the cell but does not refill it.
                lesson.IsFixed = True
            Next
        End Sub

        ''' <summary>DataRow에서 안전하게 문자열 추출</summary>
        Private Function ColStr(row As DataRow, col As String) As String
            ' A missing row or column gives "" instead of an exception.
            If row Is Nothing OrElse Not row.Table.Columns.Contains(col) Then Return ""
            ' A DBNull value passes through If unchanged, and its ToString is an empty string.
            Return If(row(col), "").ToString()
        End Function

        ''' <summary>
        '''   교육과정5 DB에서 기본값 자동 반영
        '''   - 이전 주차 누적 카운트(또는 날짜+교시 매칭)로 차시를 정함
        '''   - 단원명/학습내용/차시/쪽수/준비물/관련영역을 채움
        '''   - 이벤트/고정 칸과 사용자가 입력한 준비물은 덮어쓰지 않음
        ''' </summary>
        Private Sub ApplyCurriculumDefaults(weekData As WeeklyPlanData,
                                             allWeeks As List(Of WeeklyPlanData),
                                             Optional haknyun As Integer = 0,
                                             Optional ban As Integer = 0,
                                             Optional hakki As String = "",
                                             Optional year As String = "")
            ' Returns early for a week with no lessons or no week list to count from.
            If weekData Is Nothing OrElse weekData.Lessons.Count = 0 Then Return
            If allWeeks Is Nothing Then Return

            ' Override-aware counting is only for a single class (ban > 0) in 기존형태 mode outside
            ' the grade view. When it is on, earlier weeks are counted with their saved override
            ' codes, and the date-based correction below is skipped.
            Dim useOverride = (Not weekData.IsGradeCommon AndAlso ban > 0 AndAlso WeeklyMode.Is기존형태())

            ' cumCounts maps a subject code to how many lessons of it come before the current
            ' cell, starting from all earlier weeks.
            Dim cumCounts As New Dictionary(Of String, Integer)

            For Each w In allWeeks
                ' Only weeks numbered below the current one are counted. allWeeks is already
                ' filtered to the term unless the JSON came as an override.
                If w.WeekNumber >= weekData.WeekNumber Then Continue For
                Dim ovMap As Dictionary(Of String, String) = Nothing
                ' One override query is made per earlier week.
                If useOverride Then ovMap = LoadOverrideSubjectMap(haknyun, ban, hakki, year, w.WeekNumber)
                AccumulateLessonCounts(w, cumCounts, ovMap)
            Next

            ' cache keeps each code's curriculum list for the rest of this call.
            Dim cache As New Dictionary(Of String, List(Of CurriculumRow))
            Dim SubjectChasiCounts As New Dictionary(Of String, Dictionary(Of String, Integer))
            ' Built once per code, this map links "yyyyMMdd|period" to the 1-based position of
            ' that slot in ScheduleAssign's entry list. Entries without a date still advance the
            ' position. A failed build caches an empty map.
            Dim GetChasiIndexMap As Func(Of String, Dictionary(Of String, Integer)) =
                Function(curri As String) As Dictionary(Of String, Integer)
                    If SubjectChasiCounts.ContainsKey(curri) Then Return SubjectChasiCounts(curri)
                    Dim dateToCumCount As New Dictionary(Of String, Integer)
                    Try
                        Dim idx As Integer = 0
                        Dim entries = DevExpress.WindowsMailClient.Win.Modules.YearTime.ScheduleAssign.Build(
                            weekData.Haknyun, If(ban > 0, ban, weekData.Ban), weekData.Year, weekData.Hakki, curri)
                        For Each entry In entries
                            idx += 1
                            If entry.EntryDate <> Nothing Then
                                ' A later entry with the same date and period replaces the earlier
                                ' position.
                                dateToCumCount(entry.EntryDate.ToString("yyyyMMdd") & "|" & entry.Period) = idx
                            End If
                        Next
                    Catch : End Try
                    SubjectChasiCounts(curri) = dateToCumCount
                    Return dateToCumCount
                End Function

            ' 현재 주의 실제 주간 날짜 계산 (StartMd → 해당주 월요일)
            Dim currentWeekMonday As DateTime = Nothing
            ' Failures while finding the current week's Monday are swallowed and leave it as
            ' Nothing, which turns the date match off.
            Try
                ' The current week's start is taken from LoadWeekRanges at position WeekNumber -
                ' 1, using ban when positive and otherwise weekData.Ban. A number outside the list
                ' leaves the Monday unset.
                Dim weekRanges = LoadWeekRanges(weekData.Haknyun, If(ban > 0, ban, weekData.Ban), weekData.Hakki, weekData.Year)
                If weekData.WeekNumber >= 1 AndAlso weekData.WeekNumber <= weekRanges.Count Then
                    Dim sd = weekRanges(weekData.WeekNumber - 1).StartMd
                    ' StartMd is expected as "M.d". Any other shape or a non-numeric year leaves
                    ' the Monday unset.
                    Dim parts = If(sd, "").Split("."c)
                    Dim m As Integer = 0, d2 As Integer = 0, y As Integer = 0
                    Integer.TryParse(weekData.Year, y)
                    If parts.Length = 2 AndAlso Integer.TryParse(parts(0).Trim(), m) AndAlso
                       Integer.TryParse(parts(1).Trim(), d2) AndAlso y > 0 Then
                        ' 2학기에서 1~2월이면 다음해 날짜
                        If weekData.Hakki.Contains("2") AndAlso m <= 2 Then y += 1
                        ' Before this, months 1 and 2 of a hakki containing "2" were moved to the
                        ' following year.
                        Dim startDate As Date = New Date(y, m, d2)
                        ' (DayOfWeek + 6) Mod 7 counts days since Monday. Friday (5) gives 4, and
                        ' Sunday (0) gives 6.
                        currentWeekMonday = startDate.AddDays(-((CInt(startDate.DayOfWeek) + 6) Mod 7))
                    End If
                End If
            Catch : End Try

            ' 차시 계산: 실제 주간 날짜+교시 → ScheduleAssign 매칭
            ' 날짜 매칭 실패 시 누적카운트 폴백
            Dim sortedLessons = weekData.Lessons.OrderBy(Function(l) l.DayIndex).ThenBy(Function(l) l.Period).ToList()

            ' Cells are visited Monday first, and by period within a day, so counts rise in the
            ' order the lessons happen.
            For Each lesson In sortedLessons
                ' Empty cells take no count.
                If lesson Is Nothing OrElse lesson.IsEmpty Then Continue For
                Dim rawCode As String = lesson.SubjectCode

                ' 비수업 과목은 자동 반영 대상에서 제외
                If Not IsAutoMatchableSubject(rawCode) Then Continue For

                ' 이벤트 칸: 누적 차시 카운트에는 포함
                Dim isEvent As Boolean = String.Equals(If(lesson.Tag, ""), "event", StringComparison.OrdinalIgnoreCase)
                ' Non-class tags (holiday, vacation, eventday) skip the cell entirely. "event"
                ' cells still take a count number, matching how AccumulateLessonCounts treats
                ' earlier weeks.
                If IsNonClassTag(lesson.Tag) AndAlso Not isEvent Then Continue For

                ' When AppSettings.gBaSeulJeulSplit is off, the codes 바, 슬 and 즐 share the counter
                ' and curriculum list of 통.
                Dim code As String = rawCode
                ' 바슬 설정 OFF 시 바/슬/즐 과목을 통 과목으로 통합
                If Not AppSettings.gBaSeulJeulSplit AndAlso (rawCode = "바" OrElse rawCode = "슬" OrElse rawCode = "즐") Then code = "통"

                ' The count includes this cell. With 4 earlier lessons of a code, its first cell
                ' this week gets 5 and its second gets 6.
                cumCounts(code) = If(cumCounts.ContainsKey(code), cumCounts(code) + 1, 1)
                Dim actualSun As Integer = cumCounts(code)

                ' 날짜+교시 매칭으로 실제 차시 보정
                If Not useOverride AndAlso currentWeekMonday <> Nothing Then
                    ' When the map holds this cell's date and period, that position replaces the
                    ' value for this cell only. For example, if ScheduleAssign lists the slot as
                    ' its 7th entry, AssignSun is 7 even when the running count says 5. cumCounts
                    ' is not changed, so later unmatched cells continue from the running value.
                    Dim mappedSun As Integer = 0
                    Dim dateKey As String = currentWeekMonday.AddDays(CDbl(lesson.DayIndex)).ToString("yyyyMMdd") & "|" & lesson.Period
                    If GetChasiIndexMap(code).TryGetValue(dateKey, mappedSun) Then actualSun = mappedSun
                End If

                ' Event and fixed cells still receive AssignSun before being skipped below.
                lesson.AssignSun = actualSun

                ' 이벤트/고정 칸: 과목만 유지하고 데이터(단원명/학습내용 등)는 채우지 않음
                If isEvent OrElse lesson.IsFixed Then Continue For

                ' 교육과정5에서 해당 차시 데이터 로드
                If Not cache.ContainsKey(code) Then
                    ' A failed curriculum read caches an empty list, so the code's cells are left
                    ' as they are.
                    Dim loaded As New List(Of CurriculumRow)
                    Try
                        Dim r = EasyEduDb.Get교육과정2(weekData.Haknyun, weekData.Hakki, code, weekData.Year)
                        ' True is passed here, while the Jeondam applier passes False.
                        loaded = WeeklyPlanService.ParseCurriculumJson(r, True)
                    Catch : End Try
                    cache(code) = loaded
                End If

                Dim bList As List(Of CurriculumRow) = cache(code)
                If bList.Count = 0 Then Continue For

                Dim bRow As CurriculumRow = Nothing
                ' actualSun is a 1-based index into the list: 5 picks bList(4). Zero, or a count
                ' past the end of the list, leaves the cell unchanged.
                If actualSun >= 1 AndAlso actualSun <= bList.Count Then bRow = bList(actualSun - 1)
                If bRow Is Nothing Then Continue For

                ' 교육과정5 데이터 덮어쓰기 (차시/학습주제 기준)
                If bRow.단원명 <> "" Then lesson.UnitName = bRow.단원명
                ' 학습주제 is preferred for LearningContent, with 학습활동 used when it is blank.
                Dim title As String = If(bRow.학습주제 <> "", bRow.학습주제, bRow.학습활동)
                If title <> "" Then lesson.LearningContent = title
                If bRow.차시 <> "" Then lesson.Chasi = bRow.차시

                ' 쪽수, 준비물 업데이트
                If bRow.쪽수 <> "" Then lesson.Page = bRow.쪽수
                ' Materials flagged as user-entered by an override or a fixed lesson are kept.
                If bRow.준비물 <> "" AndAlso Not lesson.MaterialIsUser Then
                    lesson.Material = bRow.준비물
                End If

                ' Related is set only here and in the Jeondam applier.
                If bRow.관련영역 <> "" Then lesson.Related = bRow.관련영역
            Next
        End Sub


        ''' <summary>
        '''   전담 주간계획: 이전 주차를 순회해 누적차시를 계산하고 교육과정 데이터를 반영.
        '''   학년 행사일에 해당하는 칸은 행사로 표시.
        ''' </summary>
        Private Sub ApplyJeondamCurriculumDefaults(weekData As WeeklyPlanData,
                                                    allWeeks As List(Of WeeklyPlanData),
                                                    hakki As String, year As String,
                                                    Optional jeondamTeacher As String = "",
                                                    Optional haknyun As Integer = 0,
                                                    Optional ban As Integer = 0)
            ' Returns early for a week with no lessons or no week list.
            If weekData Is Nothing OrElse weekData.Lessons.Count = 0 Then Return
            If allWeeks Is Nothing Then Return

            ' Per-week Jeondam progress overrides are read only when both haknyun and ban are
            ' positive.
            Dim hasOv = (haknyun > 0 AndAlso ban > 0)

            ' ────────────────────────────────────────────────
            '  1단계: 이전 주차 누적카운트 계산
            '  - 행사 칸, 학년 행사일은 카운트하지 않음
            ' ────────────────────────────────────────────────
            Dim cumCounts As New Dictionary(Of String, Integer)

            ' 학년별 행사일 맵 (날짜 → 행사명)
            Dim EventDateMaps As New Dictionary(Of Integer, Dictionary(Of String, String))
            ' Loaded once per grade number, this map holds the 학년행사 rows whose 적용과목 is 행사일. Each
            ' is keyed by NormDate of 날짜 and maps to the trimmed 행사명. A missing column or a failed
            ' read caches an empty map.
            Dim GetEventDateMap As Func(Of Integer, Dictionary(Of String, String)) =
                Function(gubun As Integer) As Dictionary(Of String, String)
                    If Not EventDateMaps.ContainsKey(gubun) Then
                        Dim map As New Dictionary(Of String, String)
                        Try
                            Dim dtEv = EasyEduDb.Get학년행사(gubun)
                            If dtEv IsNot Nothing AndAlso dtEv.Columns.Contains("적용과목") Then
                                For Each rowEv As DataRow In dtEv.Rows
                                    ' Events meant for other 적용과목 values do not block counting.
                                    If rowEv("적용과목").ToString().Trim() <> "행사일" Then Continue For
                                    Dim dateKey As String = WeeklyHangsaHelper.NormDate(rowEv("날짜").ToString())
                                    If dateKey <> "" Then map(dateKey) = rowEv("행사명").ToString().Trim()
                                Next
                            End If
                        Catch : End Try
                        EventDateMaps(gubun) = map
                    End If
                    Return EventDateMaps(gubun)
                End Function

            ' 주차 StartMd → 해당 주 월요일
            Dim ComputeWeekStart As Func(Of WeeklyPlanData, DateTime) =
                Function(wd As WeeklyPlanData) As DateTime
                    ' Parses StartMd as "M.d", preferring the year parameter over wd.Year. Months
                    ' 1 and 2 of a hakki containing "2" move to the next year, and the result is
                    ' stepped back to its Monday.
                    Try
                        Dim mdParts = If(wd.StartMd, "").Split("."c)
                        Dim yy As Integer = 0
                        Integer.TryParse(If(year <> "", year, wd.Year), yy)
                        Dim mm As Integer, dd As Integer
                        If mdParts.Length = 2 AndAlso Integer.TryParse(mdParts(0).Trim(), mm) AndAlso
                           Integer.TryParse(mdParts(1).Trim(), dd) AndAlso yy > 0 Then
                            If If(wd.Hakki, "").Contains("2") AndAlso mm <= 2 Then yy += 1
                            Dim startDate As New Date(yy, mm, dd)
                            Return startDate.AddDays(-((CInt(startDate.DayOfWeek) + 6) Mod 7))
                        End If
                    Catch : End Try
                    ' DateTime.MinValue equals the default Nothing, so the callers' "<> Nothing"
                    ' checks treat it as having no date.
                    Return DateTime.MinValue
                End Function

            ' Takes the grade from a cell's 학반 part: "1-2" gives 1, and a bare "3" gives 3. A
            ' value outside 1–6, or no 학반, returns defG.
            Dim JeondamCellGradeParser As Func(Of String, Integer, Integer) =
                Function(cellRaw As String, defG As Integer) As Integer
                    Dim 과목 As String = "" : Dim 학반 As String = ""
                    SplitJeondamCell(cellRaw, 과목, 학반)

                    If 학반 <> "" Then
                        Dim parenIdx As Integer = 학반.IndexOf("-"c)
                        Dim grade As String = If(parenIdx > 0, 학반.Substring(0, parenIdx), 학반)
                        Dim g As Integer = 0
                        If Integer.TryParse(grade.Trim(), g) AndAlso g >= 1 AndAlso g <= 6 Then
                            Return g
                        End If
                    End If
                    Return defG
                End Function

            For Each w In allWeeks
                ' Only weeks before the current one feed the counters.
                If w.WeekNumber >= weekData.WeekNumber Then Continue For

                Dim ovMap As Dictionary(Of String, String) = Nothing
                Dim ovChasi As Dictionary(Of String, Integer) = Nothing
                ' ovChasi comes back ByRef. It is a new, possibly empty dictionary even when ovMap
                ' is Nothing.
                If hasOv Then ovMap = LoadJeondamOverrideMap(jeondamTeacher, haknyun, ban, hakki, year, w.WeekNumber, ovChasi)

                ' Hangsa slots are computed for week w, using the haknyun parameter rather than
                ' w.Haknyun.
                Dim hangsaSlots As HashSet(Of String) = LoadHangsaSlots(w, haknyun, year)
                For Each ll In w.Lessons.OrderBy(Function(l) l.DayIndex).ThenBy(Function(l) l.Period)
                    If ll Is Nothing OrElse ll.IsEmpty Then Continue For
                    ' Here every non-class tag, "event" included, stops the cell from counting.
                    ' This differs from ApplyCurriculumDefaults, which counts event cells.
                    If IsNonClassTag(ll.Tag) Then Continue For

                    Dim cName As String = ll.SubjectCode
                    Dim slotKey As String = ll.DayIndex & "|" & ll.Period
                    ' A saved cell for this slot replaces the JSON text for counting. A saved
                    ' cleared slot maps to "", whose counter key is empty, so it is not counted.
                    If ovMap IsNot Nothing AndAlso ovMap.ContainsKey(slotKey) Then cName = ovMap(slotKey)

                    ' Counters are kept per class and subject, e.g. "1-2컴퓨터", so the same subject
                    ' taught to two classes advances separately.
                    Dim ckey As String = JeondamCounterKey(cName)
                    If ckey = "" Then Continue For

                    ' ★★ 행사 칸 스킵: 누적카운트 증가 없이 건너뜀
                    If hangsaSlots IsNot Nothing AndAlso hangsaSlots.Contains(slotKey) Then Continue For

                    ' 학년 행사일 스킵
                    Dim crossDate As DateTime = ComputeWeekStart(w)
                    If crossDate <> Nothing AndAlso
                       GetEventDateMap(JeondamCellGradeParser(cName, w.Haknyun)).ContainsKey(crossDate.AddDays(CDbl(ll.DayIndex)).ToString("yyyy-MM-dd")) Then
                        Continue For
                    End If

                    ' 차시 증가!
                    cumCounts(ckey) = If(cumCounts.ContainsKey(ckey), cumCounts(ckey) + 1, 1)
                    ' A saved 차시 for the slot replaces the counter after the increment. For
                    ' example, a saved 10 makes the next lesson of that class and subject number
                    ' 11.
                    If ovChasi IsNot Nothing AndAlso ovChasi.ContainsKey(slotKey) Then
                        cumCounts(ckey) = ovChasi(slotKey)
                    End If
                Next
            Next

            ' ────────────────────────────────────────────────
            '  2단계: 현재 주차 적용
            ' ────────────────────────────────────────────────
            Dim cache As New Dictionary(Of String, List(Of CurriculumRow))
            ' The current week's hangsa slots are computed once, before its cells are visited.
            Dim curHangsa As HashSet(Of String) = LoadHangsaSlots(weekData, haknyun, year)

            For Each lesson In weekData.Lessons.OrderBy(Function(l) l.DayIndex).ThenBy(Function(l) l.Period)
                If lesson Is Nothing OrElse lesson.IsEmpty Then Continue For
                ' Event, holiday and vacation cells are neither counted nor filled in the current
                ' week.
                If IsNonClassTag(lesson.Tag) Then Continue For

                ' 행사 칸은 누적 안함 & 과목 유지
                If curHangsa IsNot Nothing AndAlso curHangsa.Contains(lesson.DayIndex & "|" & lesson.Period) Then Continue For

                Dim 과목 As String = "" : Dim 학반 As String = ""
                ' The current week uses the cell's own SubjectCode. Override maps are only
                ' consulted for earlier weeks.
                SplitJeondamCell(lesson.SubjectCode, 과목, 학반)
                If 과목 = "" Then Continue For

                ' 비수업 과목 제외
                If Not IsAutoMatchableSubject(과목) Then Continue For

                ' 학년별 연간행사 결정
                Dim lessonGubun As Integer = weekData.Haknyun
                ' The curriculum grade comes from the 학반 part, parsed as in
                ' JeondamCellGradeParser, and defaults to weekData.Haknyun.
                If 학반 <> "" Then
                    Dim parenIdx2 As Integer = 학반.IndexOf("-"c)
                    Dim gradeStr = If(parenIdx2 > 0, 학반.Substring(0, parenIdx2), 학반)
                    Dim g2 As Integer = 0
                    If Integer.TryParse(gradeStr.Trim(), g2) AndAlso g2 >= 1 AndAlso g2 <= 6 Then lessonGubun = g2
                End If

                ' ── 연간행사 덮어쓰기: 행사일이면 행사로 표시 ──
                Dim weekMon As DateTime = ComputeWeekStart(weekData)
                ' A cell on a grade event day is retagged "eventday". Its unit, page and 차시 are
                ' cleared and its content is replaced with the event name. It is not counted, and
                ' Material and Related are left as they were.
                If weekMon <> Nothing Then
                    Dim cellDate = weekMon.AddDays(CDbl(lesson.DayIndex)).ToString("yyyy-MM-dd")
                    Dim yearHangsa = GetEventDateMap(lessonGubun)
                    If yearHangsa.ContainsKey(cellDate) Then
                        ' 행사 덮어쓰기
                        lesson.Tag = "eventday"
                        lesson.UnitName = ""
                        lesson.LearningContent = "★ " & yearHangsa(cellDate) & " (행사일)"
                        lesson.Chasi = ""
                        lesson.Page = ""
                        Continue For
                    End If
                End If

                ' 수업 칸: 누적카운트 계산
                Dim ckey As String = JeondamCounterKey(lesson.SubjectCode)
                ' A blank counter key means no subject could be read.
                If ckey = "" Then Continue For

                ' As in the earlier weeks: with 5 prior lessons for "1-2컴퓨터", the next one becomes
                ' 6.
                cumCounts(ckey) = If(cumCounts.ContainsKey(ckey), cumCounts(ckey) + 1, 1)
                Dim actualSun As Integer = cumCounts(ckey)

                ' Fixed cells advance the counter but keep their contents.
                If lesson.IsFixed Then Continue For

                ' ── 교육과정 전담 데이터 로드 (학년|과목 단위 캐시) ──
                Dim curKey As String = lessonGubun & "|" & 과목
                ' Lists are cached per grade and subject. They are read with the hakki and year
                ' parameters when given, otherwise with the week's own values.
                If Not cache.ContainsKey(curKey) Then
                    Dim bList As New List(Of CurriculumRow)
                    Try
                        Dim r = EasyEduDb.Get교육과정2(lessonGubun,
                            If(hakki <> "", hakki, weekData.Hakki), 과목,
                            If(year <> "", year, weekData.Year))
                        bList = WeeklyPlanService.ParseCurriculumJson(r, False)
                    Catch : End Try
                    cache(curKey) = bList
                End If

                Dim bList2 As List(Of CurriculumRow) = cache(curKey)
                If bList2.Count = 0 Then Continue For

                ' 누적 차시(actualSun)와 Sun이 같은 행을 매칭
                Dim bRow As CurriculumRow = Nothing
                ' The row whose Sun equals the count is preferred. For example, count 6 picks the
                ' row with Sun 6 wherever it sits in the list.
                For Each crv In bList2
                    If crv.Sun = actualSun Then bRow = crv : Exit For
                Next

                ' 매칭 실패 시 누적 차시를 인덱스로 사용
                If bRow Is Nothing AndAlso actualSun >= 1 AndAlso actualSun <= bList2.Count Then
                    ' If no Sun matches, the count is used as a 1-based position instead, so 6
                    ' picks bList2(5).
                    bRow = bList2(actualSun - 1)
                End If
                If bRow Is Nothing Then Continue For

                ' 교육과정 데이터 반영
                If bRow.단원명 <> "" Then lesson.UnitName = bRow.단원명
                ' Fields overwrite only when non-empty, and 학습주제 takes precedence over 학습활동, as in
                ' ApplyCurriculumDefaults.
                Dim title As String = If(bRow.학습주제 <> "", bRow.학습주제, bRow.학습활동)
                If title <> "" Then lesson.LearningContent = title
                If bRow.차시 <> "" Then lesson.Chasi = bRow.차시
                If bRow.쪽수 <> "" Then lesson.Page = bRow.쪽수
                ' User-entered materials are kept.
                If bRow.준비물 <> "" AndAlso Not lesson.MaterialIsUser Then lesson.Material = bRow.준비물
                If bRow.관련영역 <> "" Then lesson.Related = bRow.관련영역
            Next
        End Sub


        ''' <summary>특정 교사의 특정 주차 주간 진도 DB 조회 → {요일|교시 → 과목+학반} + {요일|교시 → 차시} 반환. 없으면 Nothing</summary>
        Friend Function LoadJeondamOverrideMap(teacher As String, haknyun As Integer, ban As Integer,
                                                hakki As String, year As String, weekNumber As Integer,
                                                Optional ByRef chasiMap As Dictionary(Of String, Integer) = Nothing) As Dictionary(Of String, String)
            Dim map As New Dictionary(Of String, String)()
            ' chasiMap is replaced before any read, so it is a new dictionary on every exit path.
            chasiMap = New Dictionary(Of String, Integer)()
            Try
                Dim dt = EasyEduDb.Get전담주간진도(teacher, haknyun, ban, hakki, year, weekNumber)
                ' No rows means no override, and Nothing is returned.
                If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
                For Each rowDb As DataRow In dt.Rows
                    Dim dayIdx As Integer = WeeklyMode.DayNameToIndex(Convert.ToString(rowDb("요일")))
                    Dim period As Integer = Convert.ToInt32(If(IsDBNull(rowDb("교시")), 0, rowDb("교시")))
                    ' Rows whose day does not map, or whose period is null or not positive, are
                    ' skipped.
                    If dayIdx < 0 OrElse period <= 0 Then Continue For
                    ' A 비움 = 1 row is recorded as "" for its slot. Any other row needs a 과목코드 or a
                    ' 과목, or it is dropped.
                    Dim isEmpty As Boolean = Not IsDBNull(rowDb("비움")) AndAlso Convert.ToInt32(rowDb("비움")) = 1
                    Dim cellRaw As String = ""
                    If Not isEmpty Then
                        Dim code As String = SafeRow(rowDb, "과목코드")
                        If code = "" Then code = SafeRow(rowDb, "과목")
                        If code = "" Then Continue For

                        ' The stored text is the code followed by 학반. For example, "조" and "1-2"
                        ' give "조1-2", the bracketless form that SplitJeondamCell accepts.
                        cellRaw = code & SafeRow(rowDb, "학반")

                        ' 차시 읽기
                        Dim ch As Integer = ParseChasiNumber(SafeRow(rowDb, "차시"))
                        ' Only a positive leading 차시 number is kept: "3/20" gives 3, and a blank
                        ' gives nothing.
                        If ch > 0 Then chasiMap(dayIdx & "|" & period) = ch
                    End If
                    ' Keys use "day|period", the same form as the slotKey in
                    ' ApplyJeondamCurriculumDefaults.
                    map(dayIdx & "|" & period) = cellRaw
                Next
            Catch ex As Exception
                Debug.WriteLine("LoadJeondamOverrideMap 오류: " & ex.Message)
                ' On an error, any partial results are discarded.
                Return Nothing
            End Try
            ' An empty map is returned as Nothing, so callers need only one null check.
            Return If(map.Count = 0, Nothing, map)
        End Function

        ''' <summary>해당 주차의 행사(hangsa) 칸 키("요일|교시") 세트를 반환</summary>
        Friend Function LoadHangsaSlots(wd As WeeklyPlanData, haknyun As Integer, year As String) As HashSet(Of String)
            Dim slots As New HashSet(Of String)()
            Try
                ' No week, or a haknyun of 0 or less, yields an empty set.
                If wd Is Nothing OrElse haknyun <= 0 Then Return slots
                ' The base date is StartMd's own day from MondayOf, with no weekday shift.
                Dim monday As DateTime = MondayOf(wd, year)
                If monday = Nothing Then Return slots
                ' The helper is given a function that turns a day offset into "yyyy-MM-dd",
                ' counted from that base date.
                Dim entriesT = WeeklyHangsaHelper.GetHangsaSlotsForWeek(haknyun, year, Function(d) monday.AddDays(d).ToString("yyyy-MM-dd"))
                For Each t In entriesT
                    ' Each tuple holds a day index in Item1 and a period span from Item2 to Item3,
                    ' inclusive. A start period below 1 drops the tuple.
                    If t.Item2 < 1 Then Continue For
                    For p = t.Item2 To t.Item3
                        ' 특정 과목 대상 행사(Item5)는 해당 칸의 과목이 일치할 때만 행사 칸으로 처리
                        If t.Item5 <> "" Then
                            Dim pl = wd.Lessons.FirstOrDefault(Function(x) x IsNot Nothing AndAlso x.DayIndex = t.Item1 AndAlso x.Period = p)
                            If pl Is Nothing OrElse pl.IsEmpty Then Continue For
                            Dim 과목x As String = "", 학반x As String = ""
                            SplitJeondamCell(pl.SubjectCode, 과목x, 학반x)
                            If 과목x = "" Then Continue For
                            If Not t.Item5.StartsWith(과목x) Then Continue For
                        End If
                        ' Slots use the "day|period" key shared with the counting loops.
                        slots.Add(t.Item1 & "|" & p)
                    Next
                Next
            Catch ex As Exception
                Debug.WriteLine("LoadHangsaSlots 오류: " & ex.Message)
            End Try
            Return slots
        End Function

        ''' <summary>wd.StartMd("M.d") + year → 해당 주 시작 날짜</summary>
        Private Shared Function MondayOf(wd As WeeklyPlanData, year As String) As DateTime
            Try
                ' A blank StartMd yields Nothing.
                Dim sd As String = If(wd.StartMd, "").Trim()
                If sd = "" Then Return Nothing
                Dim parts = sd.Split("."c)
                If parts.Length < 2 Then Return Nothing
                Dim mon As Integer = 0, day As Integer = 0, yr As Integer = 0
                If Not Integer.TryParse(parts(0).Trim(), mon) Then Return Nothing
                If Not Integer.TryParse(parts(1).Trim(), day) Then Return Nothing
                If Not Integer.TryParse(If(year, "").Trim(), yr) Then Return Nothing
                ' Only the range 1–31 is checked. A day the month lacks makes New Date throw, and
                ' the Catch then returns Nothing.
                If mon < 1 OrElse mon > 12 OrElse day < 1 OrElse day > 31 Then Return Nothing
                ' Months 1 and 2 always move to year + 1, whatever the hakki. The date itself is
                ' returned without moving it to a Monday.
                If mon <= 2 Then yr += 1
                Return New Date(yr, mon, day)
            Catch : End Try
            Return Nothing
        End Function

        ''' <summary>"3/20" → 3 ("/" 앞 숫자만 파싱)</summary>
        Private Shared Function ParseChasiNumber(text As String) As Integer
            ' A null or blank input gives 0.
            Dim s As String = If(text, "").Trim()
            If s = "" Then Return 0
            ' Only the text before the first "/" is parsed: "12" gives 12, and "x/20" gives 0.
            Dim head As String = s.Split("/"c)(0).Trim()
            Dim n As Integer = 0
            If Integer.TryParse(head, n) Then Return n
            Return 0
        End Function

        ''' <summary>전담 JSON 셀 raw("과목(학년-반)") → 누적차시 카운터 키(반 포함 "1-2컴퓨터"). 반정보가 없으면 과목만</summary>
        Private Shared Function JeondamCounterKey(raw As String) As String
            Dim 과목 As String = ""
            Dim 학반 As String = ""
            ' Cells that SplitJeondamCell cannot split keep their whole text as 과목.
            SplitJeondamCell(raw, 과목, 학반)
            If 과목 = "" Then Return ""
            ' With 학반 present the key is 학반 plus 과목, e.g. "컴퓨터(1-2)" gives "1-2컴퓨터". Without it,
            ' the key is just 과목.
            Return If(학반 = "", 과목, 학반 & 과목)
        End Function

        ''' <summary>전담 JSON 셀 "과목(학년-반)" → 과목과 학반 분리</summary>
        Private Shared Sub SplitJeondamCell(raw As String, ByRef 과목 As String, ByRef 학반 As String)
            과목 = If(raw, "").Trim()
            학반 = ""
            ' A null or blank input leaves both outputs empty.
            If String.IsNullOrEmpty(과목) Then Return
            ' Text ending in 학년) or 학년 is returned whole, with no 학반.
            If 과목.EndsWith("학년)") OrElse 과목.EndsWith("학년") Then Return

            Dim idx As Integer = 과목.IndexOf("("c)
            ' A parenthesis after the first character splits only when the bracketed part has a
            ' "-" after its first character. For example, "컴퓨터(1-2)" gives 과목 "컴퓨터" and 학반 "1-2".
            ' Bracketed text without a hyphen stays inside 과목.
            If idx > 0 Then
                Dim 학반Raw As String = 과목.Substring(idx + 1).TrimEnd(")"c)
                If 학반Raw.IndexOf("-"c) > 0 Then
                    과목 = 과목.Substring(0, idx).Trim()
                    학반 = 학반Raw.Trim()
                End If
            Else
                ' DB cellRaw처럼 괄호 없이 "조1-2" 형태인 경우
                Dim classStartIdx As Integer = -1
                ' Finds the first digit, where a bracketless class part would begin.
                For i As Integer = 0 To 과목.Length - 1
                    If Char.IsDigit(과목(i)) Then
                        classStartIdx = i
                        Exit For
                    End If
                Next

                ' A digit at position 0 never splits, so text such as "1-2" stays whole as 과목.
                If classStartIdx > 0 Then
                    Dim 학반Raw As String = 과목.Substring(classStartIdx)
                    ' Splits only when a "-" follows the first digit of the class part. For
                    ' example, "조1-2" gives 과목 "조" and 학반 "1-2".
                    If 학반Raw.IndexOf("-"c) > 0 Then
                        학반 = 학반Raw.Trim()
                        과목 = 과목.Substring(0, classStartIdx).Trim()
                    End If
                End If
            End If
        End Sub

        ' ── 한 주차의 과목별 누적 카운트 합산 ──
        Private Sub AccumulateLessonCounts(weekData As WeeklyPlanData, cumCounts As Dictionary(Of String, Integer), Optional overrideMap As Dictionary(Of String, String) = Nothing)
            ' Applies the same counting rules as the current-week loop in ApplyCurriculumDefaults,
            ' in day-then-period order.
            For Each lsl In weekData.Lessons.OrderBy(Function(l) l.DayIndex).ThenBy(Function(l) l.Period)
                If lsl Is Nothing Then Continue For
                ' Empty cells count as "", which IsAutoMatchableSubject rejects unless an override
                ' supplies a code.
                Dim rawCode = If(lsl.IsEmpty, "", lsl.SubjectCode)
                If overrideMap IsNot Nothing Then
                    ' The key uses "_", the same form LoadOverrideSubjectMap writes.
                    Dim ovKey = lsl.DayIndex & "_" & lsl.Period
                    Dim ovCode As String = Nothing
                    If overrideMap.TryGetValue(ovKey, ovCode) Then rawCode = ovCode
                End If
                ' A cleared override ("") or a non-class code stops the cell from counting.
                If Not IsAutoMatchableSubject(rawCode) Then Continue For
                Dim isEv As Boolean = String.Equals(If(lsl.Tag, ""), "event", StringComparison.OrdinalIgnoreCase)
                ' Event cells count; holiday, vacation and eventday cells do not.
                If IsNonClassTag(lsl.Tag) AndAlso Not isEv Then Continue For
                ' Merges 바, 슬 and 즐 into 통 exactly as the current-week loop does, so both loops
                ' share the same keys.
                If Not AppSettings.gBaSeulJeulSplit AndAlso (rawCode = "바" OrElse rawCode = "슬" OrElse rawCode = "즐") Then rawCode = "통"
                ' One count is added per remaining cell.
                cumCounts(rawCode) = If(cumCounts.ContainsKey(rawCode), cumCounts(rawCode) + 1, 1)
            Next
        End Sub


        ''' <summary>
        ''' Builds a map from "day_period" to a saved subject code for one week.
        ''' </summary>
        Private Function LoadOverrideSubjectMap(haknyun As Integer, ban As Integer, hakki As String, year As String, weekNumber As Integer) As Dictionary(Of String, String)
            Dim map As New Dictionary(Of String, String)()
            Try
                ' Reads the same override rows that ApplyWeekOverride writes into cells.
                Dim dt = EasyEduDb.Get주간override(haknyun, ban, hakki, year, weekNumber)
                If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
                For Each r As DataRow In dt.Rows
                    Dim dayIdx = WeeklyMode.DayNameToIndex(Convert.ToString(r("요일")))
                    Dim pd = Convert.ToInt32(If(IsDBNull(r("교시")), 0, r("교시")))
                    ' Rows whose day does not map, or whose period is not positive, are skipped.
                    If dayIdx < 0 OrElse pd <= 0 Then Continue For
                    Dim empty = Not IsDBNull(r("비움")) AndAlso Convert.ToInt32(r("비움")) = 1
                    Dim code As String = If(empty, "", SafeRow(r, "과목코드"))
                    ' Cleared slots map to "", so the cell stops counting. Non-cleared rows with a
                    ' blank code are left out, so the JSON cell still counts.
                    If empty OrElse code <> "" Then map(dayIdx & "_" & pd) = code
                Next
            Catch : Return Nothing
            End Try
            ' No rows, no kept entries and any error all return Nothing.
            Return If(map.Count > 0, map, Nothing)
        End Function

        ''' <summary>누적 카운트 대상 과목 판별 (비수업 칸 제외)</summary>
        Private Function IsAutoMatchableSubject(code As String) As Boolean
            ' Null, empty and whitespace-only codes never count.
            If String.IsNullOrWhiteSpace(code) Then Return False
            Select Case code
                ' These single-character codes mark cells that are neither counted nor filled.
                ' Every other non-blank code counts.
                Case "행", "고", "재", "량", "휴", "업", "일", "방", " " : Return False
                Case Else : Return True
            End Select
        End Function

        ' ── 비수업 tag 판별 (holiday/vacation/event/eventday) ──
        Private Function IsNonClassTag(tag As String) As Boolean
            If String.IsNullOrEmpty(tag) Then Return False
            ' The comparison ignores case, so "Event" and "EVENT" match as well.
            Select Case tag.ToLower()
                Case "holiday", "vacation", "event", "eventday" : Return True
                Case Else : Return False
            End Select
        End Function

        ' ── DataRow 안전 읽기 (컬럼 없어도 예외 안 남) ──
        Private Function SafeRow(row As DataRow, col As String) As String
            Try
                ' A missing column returns "" instead of throwing.
                If Not row.Table.Columns.Contains(col) Then Return ""
                Dim v = row(col)
                ' Null and DBNull both read as "".
                If v Is Nothing OrElse v Is DBNull.Value Then Return ""
                Return v.ToString()
            Catch : Return ""
            End Try
        End Function

        ' ── date 문자열에서 MMdd 숫자 추출 ("2026.03.20" → 320) ──
        Private Function ExtractMonthDayInt(dateStr As String) As Integer
            ' A blank input gives 0, which callers treat as no date.
            If String.IsNullOrWhiteSpace(dateStr) Then Return 0
            ' "-" and "/" are treated as dots.
            Dim s = dateStr.Trim().Replace("-", ".").Replace("/", ".")
            Dim parts = s.Split("."c)
            Dim mon As Integer, d As Integer
            ' Three parts are read as year, month and day, with the year ignored. For example,
            ' month 3 and day 20 give 320.
            If parts.Length = 3 Then
                If Integer.TryParse(parts(1), mon) AndAlso Integer.TryParse(parts(2), d) Then
                    Return mon * 100 + d
                End If
            ElseIf parts.Length = 2 Then
                If Integer.TryParse(parts(0), mon) AndAlso Integer.TryParse(parts(1), d) Then
                    Return mon * 100 + d
                End If
            End If
            ' Any other shape or a non-numeric part gives 0.
            Return 0
        End Function

        ' ── 전체 날짜 문자열 → DateTime ("2026.03.20" / "2026-03-20") ──
        Private Function TryParseFullDate(s As String, ByRef result As DateTime) As Boolean
            ' result is reset first, so a failed parse leaves the DateTime default.
            result = Nothing
            If String.IsNullOrWhiteSpace(s) Then Return False
            ' Dots and slashes become hyphens before DateTime.TryParse, which reads the text using
            ' the current culture.
            Dim clean = s.Trim().Replace(".", "-").Replace("/", "-")
            Return DateTime.TryParse(clean, result)
        End Function

    End Class

End Namespace
