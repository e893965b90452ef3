' Fills named fields in the document object passed as hwp for two yearly school-calendar layouts.
' Both routines walk the school year from March of the base year (parsed from tyear, or the
' current year if that fails) through February of the next. They look up each date in the per-day
' event dictionary from 일자별표시사전 and write text through TryPutField. The first writes one field per
' day plus monthly and semester class-day totals. The second builds each month's event and holiday
' lists, then calls ShadeHaksaVacation for the summer and winter ranges.
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Modules.Haksa

Namespace Forms
    Partial Public Class HaksaForm
        Inherits EduXtraForm

        Private Sub FillHaksa1_1Fields(hwp As Object)
            TryPutField(hwp, "제목", "연간 학사일정 및 학교 행사 일람표")
            Dim baseYear As Integer = 0
            If Not Integer.TryParse(tyear, baseYear) Then baseYear = DateTime.Now.Year
            Dim dayEvents As Dictionary(Of DateTime, List(Of String)) = 일자별표시사전()
            Dim months As Integer() = New Integer() {3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 1, 2}
            Dim monthDays As New Dictionary(Of Integer, Integer)()
            For Each mon As Integer In months
                monthDays(mon) = 0
            Next
            For Each mon As Integer In months
                ' January and February belong to the next calendar year. For example, tyear "2024"
                ' gives 2025-01 and 2025-02, so February has 28 days.
                Dim yr As Integer = If(mon < 3, baseYear + 1, baseYear)
                Dim daysInMonth As Integer = DateTime.DaysInMonth(yr, mon)
                For day As Integer = 1 To daysInMonth
                    Dim dt As New DateTime(yr, mon, day)
                    ' Field names are 학 plus the zero-padded month and day, so March 5 becomes
                    ' 학0305. Days with no events get an empty string, which blanks the field.
                    Dim fieldName As String = "학" & mon.ToString("D2") & day.ToString("D2")
                    Dim fieldText As String = ""
                    ' Distinct drops duplicate names listed for the same date.
                    If dayEvents.ContainsKey(dt) Then fieldText = String.Join(", ", dayEvents(dt).Distinct())
                    TryPutField(hwp, fieldName, fieldText)
                Next
            Next
            Dim classDays As Integer() = 월수업일수배열()
            Dim total As Integer = 0
            Dim firstSemester As Integer = 0
            Dim secondSemester As Integer = 0
            ' classDays is read by index in the same order as months, so index 0 is March and
            ' index 11 is February. It must hold at least 12 entries.
            For idx As Integer = 0 To 11
                monthDays(months(idx)) = classDays(idx)
                total += classDays(idx)
                ' Indices 0–5 (March–August) count toward the first semester, and 6–11
                ' (September–February) toward the second.
                If Not idx > 5 Then
                    firstSemester += classDays(idx)
                Else
                    secondSemester += classDays(idx)
                End If
                TryPutField(hwp, months(idx).ToString() & "월수업일수", classDays(idx).ToString())
            Next
            TryPutField(hwp, "연간수업일수", String.Format("※ 수업일수 : 1학기 {0}일, 2학기 {1}일  계:{2}일", firstSemester, secondSemester, total))
        End Sub

        Private Sub FillHaksa6Fields(hwp As Object)
            Dim baseYear As Integer = 0
            If Not Integer.TryParse(tyear, baseYear) Then baseYear = DateTime.Now.Year
            Dim dayEvents As Dictionary(Of DateTime, List(Of String)) = 일자별표시사전()
            Dim months As Integer() = New Integer() {3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 1, 2}
            Dim newLine As String = vbCrLf
            For Each mon As Integer In months
                Dim yr As Integer = If(mon < 3, baseYear + 1, baseYear)
                Dim daysInMonth As Integer = DateTime.DaysInMonth(yr, mon)
                Dim eventText As New StringBuilder()
                Dim holidayText As New StringBuilder()
                For day As Integer = 1 To daysInMonth
                    Dim dt As New DateTime(yr, mon, day)
                    If Not dayEvents.ContainsKey(dt) Then
                        Continue For
                    End If
                    Dim dayName As String = 요일한글(dt)
                    ' holidayDates decides which list a date's events join. Holiday dates also
                    ' have their MMdd cell passed to TouchHaksaCell with True.
                    Dim isHoliday As Boolean = holidayDates.Contains(dt)
                    For Each eventName As String In dayEvents(dt).Distinct()
                        ' Each entry looks like "*name 5일(요일)" and ends with CRLF, so every event
                        ' sits on its own line within the month field.
                        Dim line As String = String.Format("*{0} {1}일({2}){3}", eventName, day, dayName, newLine)
                        If isHoliday Then
                            holidayText.Append(line)
                        Else
                            eventText.Append(line)
                        End If
                    Next
                    If isHoliday Then TouchHaksaCell(hwp, dt.ToString("MMdd"), True)
                Next
                TryPutField(hwp, "행사" & mon.ToString(), eventText.ToString())
                TryPutField(hwp, "공휴" & mon.ToString(), holidayText.ToString())
                TouchHaksaCell(hwp, "공휴" & mon.ToString(), True)
                TouchHaksaCell(hwp, "행사" & mon.ToString(), False)
            Next
            ' Each vacation range runs from a closing-ceremony date to the matching reopening date
            ' in the current schedule input.
            Dim schedule As 학사일정입력 = 현재학사입력()
            ShadeHaksaVacation(hwp, schedule.여름방학식, schedule.여름개학식)
            ShadeHaksaVacation(hwp, schedule.겨울방학식, schedule.겨울개학식)
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            ' components is disposed only on explicit disposal, before the base form releases its
            ' own resources.
            If disposing AndAlso components IsNot Nothing Then components.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Namespace
