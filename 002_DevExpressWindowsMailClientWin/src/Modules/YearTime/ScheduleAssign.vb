' Build returns the ordered entries of one class's annual lesson plan ("연간") for one semester and
' one subject. It first works out which subject codes count as the subject, then reads the weeks
' through YearGridDbReader and flattens them into entries for those codes. Next it keeps only
' entries dated inside the requested semester. Finally it applies the grade's colored school
' events: it removes blocked slots and inserts the subject's own events in date and period order.
' Any exception in the event stage is swallowed, and the list built up to that point is returned.
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Modules.YearTime

''' <summary>
''' DB 연간수업계획 데이터를 학기(1학기/2학기) + 과목 기준으로 평탄화.
''' 분기/주간 개념 없이 회차 순서대로 YearGridEntry 리스트를 반환합니다.
''' </summary>
Public Module ScheduleAssign

    Public Function Build(thak As Integer, tban As Integer, tyear As String,
                          hakki As String, curriCode As String) As List(Of YearGridEntry)

        Static 종속 As String() = {"종", "창", "자", "동", "봉", "진", "안", "환", "독", "인", "학", "기"}
        Dim 본과목 As New HashSet(Of String) From {curriCode}
        If curriCode = "종" Then 본과목.Add("창")
        ' Any code in this list also pulls in "창" entries, so curriCode "봉" gives the set {"봉",
        ' "창"}.
        If Array.IndexOf(종속, curriCode) >= 0 Then
            본과목.Add("창")
        End If
        ' For grades 1 and 2, when gBaSeulJeulSplit is off, "통" also collects the "바", "슬" and "즐"
        ' entries.
        If thak <= 2 AndAlso Not AppSettings.gBaSeulJeulSplit AndAlso curriCode = "통" Then
            본과목.Add("바")
            본과목.Add("슬")
            본과목.Add("즐")
        End If

        Dim weeks = YearGridDbReader.ReadWeeks(thak, tban, "연간", tyear, hakki)
        Dim 전체 = YearGridDbReader.FlattenEntries(weeks, 본과목, False)

        ' A Nothing semester is treated as empty, so it selects the second half. "1학기" contains
        ' "1" and selects March to July.
        Dim isFirstHalf As Boolean = If(hakki, "").Contains("1")
        전체 = 전체.Where(Function(en)
                              ' The month comes from EntryDate when one is set. Otherwise it comes
                              ' from the part of DateStr before the dot, so "4.2" gives 4.
                              Dim month = 0
                              If en.EntryDate <> Date.MinValue Then
                                  month = en.EntryDate.Month
                              Else
                                  Dim ds = If(en.DateStr, "")
                                  Dim dotIdx = ds.IndexOf("."c)
                                  If dotIdx > 0 Then Integer.TryParse(ds.Substring(0, dotIdx), month)
                              End If
                              If month <= 0 Then Return False  ' 날짜 없는 항목 제외
                              ' Months 3 to 7 belong to the first semester and every other month
                              ' to the second. So a January entry is kept only when isFirstHalf is
                              ' False.
                              Return (month >= 3 AndAlso month <= 7) = isFirstHalf
                          End Function).ToList()

        ' ── 색깔 학사일정 읽기 ─────────────────────────────────────
        Try
            Dim 배제행사목록 As New List(Of Tuple(Of Date, Integer, String))
            Dim 제외행사키 As New HashSet(Of String)
            Dim 제외행사날짜 As New HashSet(Of Date)

            Dim dt색깔 = EasyEduDb.Get학년행사(thak)
            If dt색깔 IsNot Nothing Then
                For Each row As DataRow In dt색깔.Rows
                    Dim 적용과목 As String = row("적용과목").ToString().Trim()

                    ' A "행사일" row blocks its whole date for every subject.
                    If 적용과목 = "행사일" Then
                        Dim 날짜val As Date
                        If Date.TryParse(row("날짜").ToString(), 날짜val) Then
                            제외행사날짜.Add(날짜val.Date)
                        End If
                    Else
                        Dim 행사과목코드 As String = ""
                        ' The event's subject code is tried first as a 창체 area and then by catalog
                        ' name. A failed lookup leaves the code empty.
                        Dim 영역 = ChangcheRule.영역판정(적용과목)
                        If 영역 <> 창체영역.없음 Then 행사과목코드 = ChangcheRule.영역코드(영역)
                        If 행사과목코드 = "" Then
                            Try : 행사과목코드 = SubjectCatalog.NameToCode(적용과목) : Catch : End Try
                        End If

                        ' Events for the subject being built become inserted entries. Events for
                        ' any other subject only block their date-period slots.
                        Dim 행사가_해당학기인가 As Boolean = 본과목.Contains(행사과목코드)
                        Dim 행사날짜val As Date
                        If Not Date.TryParse(row("날짜").ToString(), 행사날짜val) Then Continue For

                        Dim 시작 = 0
                        ' "3교시" parses to 3. A row whose start period can't be parsed, or is below
                        ' 1, is skipped.
                        Int32.TryParse(row("시작시간").ToString().Replace("교시", "").Trim(), 시작)
                        If 시작 < 1 Then Continue For
                        Dim 종료 = 시작
                        ' An end period is used only if the column exists and the value is not
                        ' before the start. So 3교시 to 5교시 covers periods 3, 4 and 5.
                        If dt색깔.Columns.Contains("종료시간") Then
                            Dim 종료val = 0
                            If Int32.TryParse(row("종료시간").ToString().Replace("교시", "").Trim(), 종료val) AndAlso
                               종료val >= 시작 Then 종료 = 종료val
                        End If
                        Dim 행사명 = row("행사명").ToString().Trim()

                        For 행사교시 = 시작 To 종료
                            If 행사가_해당학기인가 Then
                                배제행사목록.Add(Tuple.Create(행사날짜val, 행사교시, 행사명))
                            Else
                                제외행사키.Add(행사날짜val.Month & "." & 행사날짜val.Day & "-" & 행사교시)
                            End If
                        Next
                    End If
                Next
            End If

            ' Blocked keys read month.day-period, e.g. "4.2-3". Entries without a date pass
            ' through both filters untouched.
            If 제외행사키.Count > 0 Then
                전체 = 전체.Where(Function(en)
                                      If en.EntryDate = Date.MinValue Then Return True
                                      Return Not 제외행사키.Contains(en.EntryDate.Month & "." & en.EntryDate.Day & "-" & en.Period)
                                  End Function).ToList()
            End If
            If 제외행사날짜.Count > 0 Then
                전체 = 전체.Where(Function(en)
                                      If en.EntryDate = Date.MinValue Then Return True
                                      Return Not 제외행사날짜.Contains(en.EntryDate.Date)
                                  End Function).ToList()
            End If

            For Each t In 배제행사목록
                ' Events outside the requested semester are dropped, using the same March-to-July
                ' rule as above.
                Dim isF = (t.Item1.Month >= 3 AndAlso t.Item1.Month <= 7)
                If isF <> isFirstHalf Then Continue For

                ' A slot already holding an entry keeps it, and the event is not inserted.
                If 전체.Any(Function(en)
                                Return en.EntryDate <> Date.MinValue AndAlso
                                       en.EntryDate.Date = t.Item1.Date AndAlso
                                       en.Period = t.Item2
                            End Function) Then Continue For

                Dim 행사엔트리 As New YearGridEntry()
                행사엔트리.EntryDate = t.Item1
                행사엔트리.DateStr = t.Item1.Month & "." & t.Item1.Day
                ' The index follows Date.DayOfWeek, where Sunday is 0.
                Dim 요일배열 = {"일", "월", "화", "수", "목", "금", "토"}
                행사엔트리.DayOfWeek = 요일배열(t.Item1.DayOfWeek)
                행사엔트리.Period = t.Item2
                행사엔트리.Tag = "event"
                행사엔트리.Value = t.Item3

                ' The event goes before the first dated entry that is later in date, or on the
                ' same date with a later period. Undated entries are skipped in the scan, and with
                ' no match the event is appended.
                Dim 삽입위치 As Integer = 전체.Count
                For i = 0 To 전체.Count - 1
                    Dim en = 전체(i)
                    If en.EntryDate = Date.MinValue Then Continue For
                    If en.EntryDate.Date > t.Item1.Date OrElse
                       (en.EntryDate.Date = t.Item1.Date AndAlso en.Period > t.Item2) Then
                        삽입위치 = i : Exit For
                    End If
                Next
                전체.Insert(삽입위치, 행사엔트리)
            Next
        Catch
        End Try

        Return 전체
    End Function

End Module
End Namespace
