' Fills the yearly timetable sheet from row 2 down, leaving rows 0 and 1 untouched.
' PopulateWeeklyDates builds the week rows from the school calendar, counts teaching days per
' semester and marks subtotal and separator rows by tagging their cells "summary" or
' "sem2_separator". ApplyFixedTimeFromDb reads fixed weekly lessons from the database and writes
' them into period cells. It depends on those column 0 tags to skip summary rows and, in year
' mode, to tell semester 1 rows from semester 2 rows. AdjustRowHeightsByBigo then sizes visible
' rows whose column 1 holds an integer.
Namespace Forms

    Partial Public Class YearTimetableForm
        Inherits EduXtraForm

        ' ================================================================
        '  멤버 변수
        ' ================================================================

        '  셀 키(행,열) → 값의 출처

        '  점유 지도: 칸 하나의 주인이 누구인지 기록

        ' ================================================================
        '  연간시간표 레이아웃 상수
        ' ================================================================
        Private Const COL_SAT As Integer = 58       '  토요일 첫 교시(시작) 열

        '  요일별 시작열 배열


        ' ================================================================
        '  PopulateWeeklyDates
        '  - 학사일정에서 학기 범위를 정하고 주 단위로 행을 채움
        '  - 공휴일을 뺀 수업일수를 세어 학기 소계/연간 합계 행 추가
        ' ================================================================
        Private Sub PopulateWeeklyDates(s As FarPoint.Win.Spread.SheetView)
            ' Any exception here is only written to debug output, so a failure part-way leaves the
            ' rows written so far in place.
            Try
                '  ① 이전 데이터 정리
                For row As Integer = 2 To s.RowCount - 1
                    ' Undoes the hiding and the 5-point separator height left by an earlier run,
                    ' so every row is reusable before the layout is rebuilt.
                    s.Rows(row).Visible = True
                    s.Rows(row).Height = 58.0F
                Next

                ' Only rows this method marked as summary or separator earlier get their spans,
                ' values and colours removed; ordinary week rows are overwritten later instead.
                For clearRow As Integer = 2 To s.RowCount - 1
                    Dim clearTag As String = ""
                    ' Reading the tag is guarded on its own so one bad cell cannot stop the
                    ' cleanup of the other rows.
                    Try : clearTag = If(s.Cells(clearRow, 0).Tag?.ToString(), "") : Catch : End Try

                    If clearTag = "summary" OrElse clearTag = "sem2_separator" Then

                        ' Each span removal sits in its own Try, so a cell that has no span does
                        ' not abort the loop.
                        Try : s.RemoveSpanCell(clearRow, 0) : Catch : End Try

                        '  요일 헤더 병합 해제
                        Dim dayCols As Integer() = {COL_MON, COL_TUE, COL_WED, COL_THU, COL_FRI, COL_SAT}
                        For Each dc As Integer In dayCols
                            Try : s.RemoveSpanCell(clearRow, dc) : Catch : End Try
                        Next

                        '  태그·값·배경색 제거
                        For cc As Integer = 0 To Math.Min(COL_BIGO, s.ColumnCount - 1)
                            ' Columns 0 through COL_BIGO are cleared, capped at the sheet's last
                            ' column so a narrower sheet does not throw.
                            s.Cells(clearRow, cc).Tag = Nothing
                            s.Cells(clearRow, cc).Value = Nothing
                            s.Cells(clearRow, cc).BackColor = Color.Empty
                        Next
                    End If
                Next

                '  연도 (gYear 우선, 없으면 올해)
                Dim baseYear As Integer = 0
                ' TryParse leaves 0 when gYear is empty or not a number, and the next line treats
                ' that 0 as "use the current year".
                Integer.TryParse(AppSettings.gYear, baseYear)
                If baseYear = 0 Then baseYear = DateTime.Now.Year

                ' mIsYearMode decides both which semesters are shown and whether the semester 2
                ' subtotal and separator band is drawn.
                Dim mIsYearMode As Boolean = (hakki = "연간")
                Dim 방학기간시작 As New DateTime
                Dim 방학기간끝 As New DateTime
                Dim 방학기간은_2학기시작 As New DateTime
                Dim 연간끝날짜 As New DateTime
                Dim 하계방학_시작 As New DateTime
                Dim 여름개학식 As New DateTime
                Dim 학년끝항목명 As String = DevExpress.WindowsMailClient.Win.Modules.Haksa.학사일정계산기.학년끝항목(thak)
                Dim 학년끝날짜 As New DateTime
                Dim 동계방학_시작 As New DateTime
                Try
                    ' Scans the calendar rows for the semester boundaries; rows with a blank or
                    ' unparseable date are skipped. Any database error is swallowed, which leaves
                    ' every date at MinValue so the defaults below apply.
                    Dim 학사DB_B = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get학사일정(thak)
                    If 학사DB_B IsNot Nothing AndAlso 학사DB_B.Rows.Count > 0 Then
                        For Each dr As DataRow In 학사DB_B.Rows
                            Dim eName As String = dr("항목명").ToString().Trim()
                            Dim eDate As String = dr("날짜").ToString().Trim()
                            If eDate = "" Then Continue For

                            Dim parsedDt As DateTime
                            If Not DateTime.TryParse(eDate, parsedDt) Then Continue For

                            If eName = "시업식" OrElse eName = "입학식" Then
                                ' A new DateTime equals DateTime.MinValue, so MinValue means "not
                                ' found yet"; the earliest 시업식 or 입학식 wins.
                                If 방학기간시작 = DateTime.MinValue OrElse parsedDt < 방학기간시작 Then 방학기간시작 = parsedDt
                            End If
                            ' 여름방학식 always overwrites the semester 1 end, while 1학기종료일 is used
                            ' only if nothing has set it yet. The result therefore does not depend
                            ' on which of the two rows comes first.
                            If eName = "여름방학식" Then
                                방학기간끝 = parsedDt
                                하계방학_시작 = parsedDt
                            ElseIf eName = "1학기종료일" Then
                                ' Only fills the semester 1 end when no 여름방학식 has been seen so
                                ' far.
                                If 방학기간끝 = DateTime.MinValue Then 방학기간끝 = parsedDt
                            End If
                            If eName = "2학기시작일" Then
                                ' When several 2학기시작일 rows exist, the earliest one is kept.
                                If 방학기간은_2학기시작 = DateTime.MinValue OrElse parsedDt < 방학기간은_2학기시작 Then 방학기간은_2학기시작 = parsedDt
                            ElseIf eName = "여름개학식" Then
                                여름개학식 = parsedDt
                            End If
                            ' The year-end item name comes from 학사일정계산기 for thak, so which
                            ' calendar row ends the year depends on the grade.
                            If eName = 학년끝항목명 Then
                                학년끝날짜 = parsedDt
                            ElseIf eName = "겨울방학식" Then
                                동계방학_시작 = parsedDt
                            End If
                        Next
                    End If
                Catch
                End Try

                '  연간 끝: 학년 끝 항목 우선, 없으면 겨울방학식
                연간끝날짜 = If(학년끝날짜 <> DateTime.MinValue, 학년끝날짜, 동계방학_시작)

                '  DB에 없으면 기본값 사용 (3월 2일, 7월 23일, 8월 18일, 다음 해 2월 12일)
                If 방학기간시작 = DateTime.MinValue Then 방학기간시작 = New DateTime(baseYear, 3, 2)
                ' The fallback is checked after the year-end choice above, so a missing year end
                ' becomes 12 February of the following year.
                If 방학기간끝 = DateTime.MinValue Then 방학기간끝 = New DateTime(baseYear, 7, 23)
                ' Semester 2 start falls back first to 여름개학식 and only then to 18 August of
                ' baseYear.
                If 방학기간은_2학기시작 = DateTime.MinValue Then 방학기간은_2학기시작 = 여름개학식
                If 방학기간은_2학기시작 = DateTime.MinValue Then 방학기간은_2학기시작 = New DateTime(baseYear, 8, 18)
                If 연간끝날짜 = DateTime.MinValue Then 연간끝날짜 = New DateTime(baseYear + 1, 2, 12)
                ' These fallbacks copy already-resolved dates, so they must run after the defaults
                ' above.
                If 하계방학_시작 = DateTime.MinValue Then 하계방학_시작 = 방학기간끝
                If 여름개학식 = DateTime.MinValue Then 여름개학식 = 방학기간은_2학기시작

                '  개학식이 2학기시작일보다 앞서면 그 사이는 1학기로 봄
                Dim 개학일 As DateTime = 여름개학식
                ' For example, with 여름개학식 on 12 August and 2학기시작일 on 18 August, 조기개학 is true and
                ' semester 1 ends on 17 August instead of on 방학기간끝.
                Dim 조기개학 As Boolean = 개학일 <> DateTime.MinValue AndAlso 개학일 < 방학기간은_2학기시작
                Dim sem1RangeEnd As DateTime = If(조기개학, 방학기간은_2학기시작.AddDays(-1), 방학기간끝)

                ' The lambda closes over the resolved dates; the week loop counts a result of 1
                ' for semester 1, 2 for semester 2, and ignores any other value.
                Dim 학기구분 As Func(Of DateTime, Integer) = Function(day As DateTime) ClassifySemesterDay(day, 방학기간시작, 방학기간끝, 조기개학, 개학일, 방학기간은_2학기시작, 연간끝날짜)

                ' With hakki "1학기" the range runs from the semester 1 start to sem1RangeEnd. With
                ' "2학기" it runs from the semester 2 start to the year end. In year mode it spans
                ' both.
                Dim sem1Visible As Boolean = mIsYearMode OrElse hakki = "1학기"
                Dim sem2Visible As Boolean = mIsYearMode OrElse hakki = "2학기"
                Dim rangeStart As DateTime = If(sem1Visible, 방학기간시작, 방학기간은_2학기시작)
                Dim rangeEnd As DateTime = If(sem2Visible, 연간끝날짜, sem1RangeEnd)

                '  시작일이 속한 주의 월요일
                Dim weekMon As DateTime = rangeStart
                ' Walks back day by day so the first row starts on a Monday; a Wednesday start
                ' moves back two days.
                Do Until weekMon.DayOfWeek = DayOfWeek.Monday
                    weekMon = weekMon.AddDays(-1)
                Loop

                '  공휴일 집합
                Dim holidaySet As New HashSet(Of String)
                ' Holidays are stored as yyyy-MM-dd strings, so the lookup ignores any time part.
                ' If the query fails, the set stays empty and no days are subtracted.
                Try
                    Dim holDt As DataTable = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get공휴일(thak)
                    For Each hr As DataRow In holDt.Rows
                        Dim hDateStr As String = hr("날짜").ToString().Trim()
                        If hDateStr = "" Then Continue For
                        Dim hDt As DateTime
                        If DateTime.TryParse(hDateStr, hDt) Then holidaySet.Add(hDt.ToString("yyyy-MM-dd"))
                    Next
                Catch : End Try

                ' 주차 is the week number written into each row, and 현재행 is the next sheet row to
                ' write; both advance only when a row is actually written.
                Dim 주차 As Integer = 1
                Dim 현재행 As Integer = 2

                Dim sem1Days As Integer = 0  '  1학기 수업일수
                Dim sem2Days As Integer = 0  '  2학기 수업일수
                ' Ensures the 1학기 subtotal and separator band is inserted only once, before the
                ' first week that contains semester 2 days.
                Dim sem2BandDone As Boolean = False

                '  필요한 행 수
                Dim 학기주차수 As Integer
                ' Example with the default dates: 2 March to 23 July is 143 days, giving
                ' ceil(20.4)+3=24 weeks. 18 August to 12 February is 178 days, giving 26+3=29
                ' weeks. The total is 24+29+5=58, which the floor then raises to 60.
                If mIsYearMode Then
                    Dim sem1Weeks As Integer = CInt(Math.Ceiling((방학기간끝 - 방학기간시작).TotalDays / 7)) + 3
                    Dim sem2Weeks As Integer = CInt(Math.Ceiling((연간끝날짜 - 방학기간은_2학기시작).TotalDays / 7)) + 3
                    학기주차수 = sem1Weeks + sem2Weeks + 5
                    학기주차수 = Math.Max(학기주차수, 60)
                Else
                    학기주차수 = CInt(Math.Ceiling((rangeEnd - weekMon).TotalDays / 7)) + 15
                End If

                ' The sheet only ever grows here; leftover rows are hidden at the end rather than
                ' removed.
                If s.RowCount < 2 + 학기주차수 Then
                    s.RowCount = 2 + 학기주차수
                    For newRow As Integer = 2 To s.RowCount - 1
                        s.Rows(newRow).Height = 58.0F
                    Next
                End If

                ' The lambda captures 현재행 and 주차 as variables, so each call sees their current
                ' values rather than the values at creation.
                Dim 주행쓰기 As Action(Of DateTime, DateTime, Integer) = Sub(firstDay As DateTime, lastDay As DateTime, days As Integer) WriteWeekRow(s, 현재행, 주차, firstDay, lastDay, days)

                ' Only Monday to Friday are checked, so Saturdays are never counted. A week that
                ' straddles the semester boundary yields one row per semester.
                Do While weekMon <= rangeEnd
                    Dim weekStart As DateTime = weekMon
                    Dim sem1Count As Integer = 0
                    Dim sem1School As Integer = 0
                    Dim sem2Count As Integer = 0
                    Dim sem2School As Integer = 0
                    Dim sem1First As DateTime = DateTime.MinValue
                    Dim sem1Last As DateTime = DateTime.MinValue
                    Dim sem2First As DateTime = DateTime.MinValue
                    Dim sem2Last As DateTime = DateTime.MinValue
                    For nLoop As Integer = 0 To 4
                        Dim d0 As DateTime = weekStart.AddDays(nLoop)
                        Dim kind As Integer = 학기구분(d0)
                        If kind = 1 AndAlso sem1Visible Then
                            sem1Count += 1
                            If sem1First = DateTime.MinValue Then sem1First = d0
                            sem1Last = d0
                            ' Holidays still make a day count toward the week's dates, but they
                            ' are left out of the teaching-day count.
                            If Not holidaySet.Contains(d0.ToString("yyyy-MM-dd")) Then sem1School += 1
                        ElseIf kind = 2 AndAlso sem2Visible Then
                            sem2Count += 1
                            If sem2First = DateTime.MinValue Then sem2First = d0
                            sem2Last = d0
                            If Not holidaySet.Contains(d0.ToString("yyyy-MM-dd")) Then sem2School += 1
                        End If
                    Next

                    ' A week with no visible semester days, such as a vacation week, writes no row
                    ' and leaves the week number unchanged.
                    If sem1Count = 0 AndAlso sem2Count = 0 Then
                        weekMon = weekMon.AddDays(7)
                    Else
                        If sem1Count > 0 Then
                            주행쓰기(sem1First, sem1Last, sem1School)
                            sem1Days += sem1School
                            주차 += 1
                            현재행 += 1
                        End If

                        '  연간: 2학기 첫 주 앞에 1학기 소계와 구분선
                        If mIsYearMode AndAlso Not sem2BandDone AndAlso sem2Count > 0 Then
                            ' Each part of the band is written only while rows remain. The band
                            ' flag is still set even if the sheet ran out, so the band is never
                            ' attempted twice.
                            If 현재행 < s.RowCount Then
                                Try
                                    ' The span covers columns 0 to 6 of the row; it sits in a Try
                                    ' because adding a span over an existing one may throw.
                                    s.AddSpanCell(현재행, 0, 1, 7)
                                Catch
                                End Try
                                s.Cells(현재행, 0).Value = String.Format("  1학기 수업일수 소계 {0}일", sem1Days)
                                s.Cells(현재행, 0).Font = New Font("맑은 고딕", 11.0F, FontStyle.Bold)
                                s.Cells(현재행, 0).ForeColor = Color.FromArgb(47, 111, 180)
                                Dim mainEndCol As Integer = Math.Min(COL_BIGO, s.ColumnCount - 1)
                                For col As Integer = 0 To mainEndCol
                                    s.Cells(현재행, col).Tag = "summary"
                                    s.Cells(현재행, col).BackColor = Color.FromArgb(248, 248, 248)
                                Next
                                현재행 += 1
                            End If
                            If 현재행 < s.RowCount Then
                                ' The thin row carries the "sem2_separator" tag that the cleanup
                                ' pass and ApplyFixedTimeFromDb look for in column 0.
                                s.Rows(현재행).Height = 5.0F
                                Dim light_sep As Integer = Math.Min(COL_BIGO, s.ColumnCount - 1)
                                For col As Integer = 0 To light_sep
                                    s.Cells(현재행, col).Tag = "sem2_separator"
                                    s.Cells(현재행, col).BackColor = Color.FromArgb(200, 210, 220)
                                Next
                                현재행 += 1
                            End If
                            ' Week numbering restarts so the first semester 2 week is numbered 1.
                            sem2BandDone = True
                            주차 = 1
                        End If

                        If sem2Count > 0 Then
                            주행쓰기(sem2First, sem2Last, sem2School)
                            sem2Days += sem2School
                            주차 += 1
                            현재행 += 1
                        End If
                        ' The Monday advances only after both semester halves of the week have
                        ' been written.
                        weekMon = weekMon.AddDays(7)
                    End If
                Loop

                '  소계/합계 행
                If 현재행 < s.RowCount Then
                    ' Year mode appends a semester 2 subtotal and then an annual total. For
                    ' example, 95 and 96 teaching days give a total of 191.
                    If mIsYearMode Then
                        Try
                            s.AddSpanCell(현재행, 0, 1, 7)
                        Catch
                        End Try
                        s.Cells(현재행, 0).Value = String.Format("  2학기 수업일수 소계 {0}일", sem2Days)
                        s.Cells(현재행, 0).Font = New Font("맑은 고딕", 11.0F, FontStyle.Bold)
                        s.Cells(현재행, 0).ForeColor = Color.FromArgb(47, 111, 180)
                        Dim endOfAnnual As Integer = Math.Min(COL_BIGO, s.ColumnCount - 1)
                        For col As Integer = 0 To endOfAnnual
                            s.Cells(현재행, col).Tag = "summary"
                            s.Cells(현재행, col).BackColor = Color.FromArgb(248, 248, 248)
                        Next
                        현재행 += 1

                        If 현재행 < s.RowCount Then
                            ' The annual total is written only if a row is still free after the
                            ' semester 2 subtotal.
                            Dim yearDays As Integer = sem1Days + sem2Days
                            Try
                                s.AddSpanCell(현재행, 0, 1, 7)
                            Catch
                            End Try
                            s.Cells(현재행, 0).Value = String.Format("  연간 수업일수 합계 {0}일", yearDays)
                            s.Cells(현재행, 0).Font = New Font("맑은 고딕", 11.0F, FontStyle.Bold)
                            s.Cells(현재행, 0).ForeColor = Color.FromArgb(192, 57, 43)
                            Dim endSummaryCount As Integer = Math.Min(COL_BIGO, s.ColumnCount - 1)
                            For col As Integer = 0 To endSummaryCount
                                s.Cells(현재행, col).Tag = "summary"
                                s.Cells(현재행, col).BackColor = Color.FromArgb(245, 245, 245)
                            Next
                            현재행 += 1
                        End If
                    Else
                        ' In semester mode, any hakki other than "1학기" is labelled and summed as
                        ' semester 2.
                        Dim sumLabel As String = If(hakki = "1학기", "1학기", "2학기")
                        Dim sumValue As Integer = If(hakki = "1학기", sem1Days, sem2Days)
                        Try
                            s.AddSpanCell(현재행, 0, 1, 7)
                        Catch
                        End Try
                        s.Cells(현재행, 0).Value = String.Format("  {0} 수업일수 소계 {1}일", sumLabel, sumValue)
                        s.Cells(현재행, 0).Font = New Font("맑은 고딕", 11.0F, FontStyle.Bold)
                        s.Cells(현재행, 0).ForeColor = Color.FromArgb(47, 111, 180)
                        Dim nEndSummaryCount As Integer = Math.Min(COL_BIGO, s.ColumnCount - 1)
                        For col As Integer = 0 To nEndSummaryCount
                            s.Cells(현재행, col).Tag = "summary"
                            s.Cells(현재행, col).BackColor = Color.FromArgb(248, 248, 248)
                        Next
                        현재행 += 1
                    End If
                End If

                '  남은 행은 비우고 숨김
                Dim unusedStartRow As Integer = 현재행
                ' Every row after the last written one is hidden, and its cells from 0 to COL_BIGO
                ' are emptied only where text is present. Tags on cells that were already empty
                ' stay as they are.
                For r As Integer = unusedStartRow To s.RowCount - 1
                    Dim nEndCellCount As Integer = Math.Min(COL_BIGO, s.ColumnCount - 1)
                    For col As Integer = 0 To nEndCellCount
                        If SafeGetText(s, r, col) <> "" Then
                            s.Cells(r, col).Value = ""
                            s.Cells(r, col).Tag = Nothing
                        End If
                    Next
                    s.Rows(r).Visible = False
                Next
            Catch ex As Exception
                ' Errors are logged and not rethrown, so callers continue with whatever the sheet
                ' holds.
                Debug.WriteLine("PopulateWeeklyDates 오류: " & ex.Message)
            End Try
        End Sub

        ' ================================================================
        '  비고 열의 줄 수에 맞춰 행 높이 조절
        ' ================================================================
        Private Sub AdjustRowHeightsByBigo(s As FarPoint.Win.Spread.SheetView)
            ' Returns immediately when no sheet is given; other errors are logged and swallowed.
            If s Is Nothing Then Return
            Try
                For row As Integer = 2 To s.RowCount - 1
                    If Not s.Rows(row).Visible Then Continue For

                    '  주 번호가 있는 행만
                    Dim gIntText As Integer
                    ' Only rows whose column 1 parses as an integer are resized; summary and
                    ' separator rows are left at their current height.
                    If Not Integer.TryParse(SafeGetText(s, row, 1), gIntText) Then Continue For

                    '  비고 열 줄 수
                    Dim csBigo As String = SafeGetText(s, row, COL_BIGO)
                    Dim lineCount As Integer = 1
                    If csBigo <> "" Then
                        ' CRLF is listed first so a Windows line break counts once rather than
                        ' twice.
                        lineCount = csBigo.Split(New String() {vbCrLf, vbLf, vbCr}, StringSplitOptions.None).Length
                        If lineCount < 1 Then lineCount = 1
                    End If
                    ' One or two lines give 45, which is lower than the 58 set by
                    ' PopulateWeeklyDates. Three lines give 50, and five lines give 78.
                    s.Rows(row).Height = Math.Max(45, lineCount * 14 + 8)
                Next
            Catch ex As Exception
                Debug.WriteLine("AdjustRowHeightsByBigo 오류: " & ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Writes each fixed weekly lesson into its period column for every eligible row from 2 to
        ''' lastValidRow, records ownership, and returns the number of cells written. Event cells
        ''' that would be overwritten are reported as conflicts instead.
        ''' </summary>
        Private Function ApplyFixedTimeFromDb(s As FarPoint.Win.Spread.SheetView, lastValidRow As Integer, dayCols As Integer()) As Integer
            Dim currentYear = AppSettings.gYear
            ' In year mode, semester 1 is queried and semester 2 is merged in after it. Rows past
            ' the semester 1 count are recorded with 고정학기 = "2학기".
            Dim queryHakki = If(hakki = "연간", "1학기", hakki)
            Dim tt_db = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get고정시간(thak, tban, queryHakki, currentYear)
            Dim sem1RowCount As Integer = If(tt_db Is Nothing, 0, tt_db.Rows.Count)
            If hakki = "연간" Then
                Dim tt_db2 = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get고정시간(thak, tban, "2학기", currentYear)
                If tt_db2 IsNot Nothing AndAlso tt_db2.Rows.Count > 0 Then
                    If tt_db Is Nothing OrElse tt_db.Rows.Count = 0 Then tt_db = tt_db2 Else tt_db.Merge(tt_db2)
                End If
            End If
            ' Returns 0 without touching the sheet when neither semester has any fixed lessons.
            If tt_db Is Nothing OrElse tt_db.Rows.Count = 0 Then Return 0

            ' Maps weekday initials Monday to Friday to indexes into dayCols; rows for any other
            ' day are skipped below.
            Dim dayIdx As New Dictionary(Of String, Integer) From {
                {"월", 0}, {"화", 1}, {"수", 2}, {"목", 3}, {"금", 4}
            }

            Dim appliedCount As Integer = 0
            For Each row As DataRow In tt_db.Rows
                Dim dayName = row("요일").ToString()
                Dim period = Convert.ToInt32(row("교시"))
                Dim subjectCode = row("과목코드").ToString()

                ' Only periods 1 to 10 are accepted.
                If Not (dayIdx.ContainsKey(dayName) AndAlso period >= 1 AndAlso period <= 10) Then Continue For
                Dim di = dayIdx(dayName)

                ' For example, Wednesday (index 2) period 3 lands in column dayCols(2)+2. The
                ' column must also lie left of COL_BIGO.
                Dim colStart = dayCols(di) + (period - 1)   '  요일 첫 교시 열 + 교시
                If colStart >= s.ColumnCount OrElse colStart >= COL_BIGO Then Continue For

                Dim startRow As Integer = lastValidRow
                ' For example, with 12 semester 1 rows, merged rows at index 0 to 11 count as
                ' "1학기" and rows from index 12 on count as "2학기".
                Dim rowHakki As String = If(hakki = "연간", If(tt_db.Rows.IndexOf(row) < sem1RowCount, "1학기", "2학기"), hakki)
                Dim inSem2 As Boolean = False
                ' The lesson is written into the rows from 2 through lastValidRow in that column,
                ' in year mode only the rows of its own semester.
                For rr = 2 To startRow
                    If rr >= s.RowCount Then Exit For
                    Dim csv = SafeGetText(s, rr, colStart)
                    ' Cells already holding 휴 or 대 are never overwritten.
                    If csv = "휴" OrElse csv = "대" Then Continue For
                    Dim cellTag As Object = s.Cells(rr, colStart).Tag
                    Dim csTag = If(cellTag Is Nothing, "", cellTag.ToString())
                    ' The full sort clears the period cells' tags, so the row is told by column 0.
                    Dim rowTag As String = If(s.Cells(rr, 0).Tag, "").ToString()
                    If hakki = "연간" Then
                        ' inSem2 turns true at the separator row and stays true. A semester 1
                        ' lesson therefore fills only rows above the separator, and a semester 2
                        ' lesson fills only rows below it.
                        If rowTag = "sem2_separator" Then inSem2 = True
                        If (rowHakki = "2학기") <> inSem2 Then Continue For
                    End If
                    ' Holiday, event-day, vacation and summary cells are left alone, as are the
                    ' summary and separator rows themselves.
                    If csTag = "holiday" OrElse csTag = "eventday" OrElse csTag = "vacation" OrElse csTag = "summary" OrElse rowTag = "summary" OrElse rowTag = "sem2_separator" Then Continue For

                    '  고정보다 순위가 높은 주인이 있으면 건너뜀 (행사 칸 제외)
                    Try
                        ' A zero owner means the cell is free. If the lookup throws, the error is
                        ' swallowed and the write proceeds. Event cells fall through so they can
                        ' be reported as conflicts.
                        Dim 점유현황 = 점유.주인(rr, colStart)
                        If CInt(점유현황) <> 0 AndAlso DevExpress.WindowsMailClient.Win.Modules.YearTime.점유지도.순위(점유현황) > DevExpress.WindowsMailClient.Win.Modules.YearTime.점유지도.순위(DevExpress.WindowsMailClient.Win.Modules.YearTime.점유주체.고정) AndAlso csTag <> "event" Then Continue For
                    Catch : End Try

                    '  행사 칸과 겹치면 충돌로 기록
                    If csv <> "" AndAlso cellTag IsNot Nothing AndAlso csTag = "event" AndAlso Not bigyoCellOwner.ContainsKey(rr & "," & colStart) Then
                        Dim conflict As New EventFixedConflict With {
                            .Row = rr, .Col = colStart, .교시 = period, .EventText = csv, .FixedText = subjectCode,
                            .고정종류 = "요일", .고정요일 = dayName, .고정학기 = rowHakki, .고정학년 = thak, .고정반 = tban, .고정연도 = currentYear
                        }
                        ' Example: with a week Monday of 4 March and Wednesday (di 2), the event
                        ' date is 6 March and the label reads "3/6(수) 3교시". Without a Monday, the
                        ' label uses the weekday name only and 행사날짜 stays unset.
                        Dim monday As DateTime? = WeekMonday(s, rr)
                        If monday.HasValue Then
                            Dim eventDate As DateTime = monday.Value.AddDays(di)
                            conflict.행사날짜 = eventDate.ToString("yyyy-MM-dd")
                            conflict.LocLabel = String.Format("{0}/{1}({2}) {3}교시", eventDate.Month, eventDate.Day, dayName, period)
                        Else
                            conflict.LocLabel = String.Format("{0}요일 {1}교시", dayName, period)
                        End If
                        AddEventFixedConflict(conflict)
                    Else
                        ' The cell is tagged "fixed" and recorded under 고정, so later passes can
                        ' see who owns it.
                        s.Cells(rr, colStart).Value = subjectCode
                        s.Cells(rr, colStart).Tag = "fixed"
                        점유적기(rr, colStart, DevExpress.WindowsMailClient.Win.Modules.YearTime.점유주체.고정, subjectCode,
                             "요일고정 " & dayName & "요일 " & period & "교시",
                             "", period)
                        s.Cells(rr, colStart).Font = New Font("맑은 고딕", 10.0F, FontStyle.Regular)
                        appliedCount += 1
                    End If
                Next
            Next

            ' Only cells actually written are counted; reported conflicts and skipped cells are
            ' not.
            Return appliedCount
        End Function

    End Class
End Namespace
