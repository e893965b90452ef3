Option Strict Off

Imports System.Text.RegularExpressions
Imports DevExpress.WindowsMailClient.Win.Modules.Haksa

Namespace Forms
Partial Public Class HaksaForm
    Inherits EduXtraForm

#Region "누름틀 도우미"

    ''' <summary>양식에 그 누름틀이 있으면 True. 한글 쪽 오류는 없음으로 본다.</summary>
    Private Function SafeFieldExist(hwp As Object, fieldName As String) As Boolean
        Try
            Return CBool(hwp.FieldExist(fieldName))
        Catch
            Return False
        End Try
    End Function

    ''' <summary>누름틀 글. 없거나 읽지 못하면 "".</summary>
    Private Function SafeGetFieldText(hwp As Object, fieldName As String) As String
        Try
            If Not SafeFieldExist(hwp, fieldName) Then Return ""
            ' Replaces a Nothing result with "", so callers can call Trim on it directly.
            Return If(CStr(hwp.GetFieldText(fieldName)), "")
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>누름틀이 든 칸을 다듬는다 — 휴일 칸은 글자를 빨갛게, 행사 칸은 왼쪽 맞춤.</summary>
    Private Sub TouchHaksaCell(hwp As Object, fieldName As String, 휴일 As Boolean)
        If Not SafeFieldExist(hwp, fieldName) Then Return
        Try
            ' Run acts wherever MoveToField leaves the cursor, and Cancel follows the command; a
            ' failure at any step is swallowed, so one bad cell does not stop the others.
            hwp.MoveToField(fieldName, True, True, True)
            hwp.Run(If(휴일, "CharShapeTextColorRed", "ParagraphShapeAlignLeft"))
            hwp.Run("Cancel")
        Catch
        End Try
    End Sub

    ''' <summary>방학식 다음 날부터 개학식 전날까지의 날짜 칸(MMdd)에 음영을 넣는다.</summary>
    Private Sub ShadeHaksaVacation(hwp As Object, 방학식 As Date, 개학식 As Date)
        ' An unset date (MinValue), or a return that does not fall after the ceremony, shades
        ' nothing. For example, 7/20 and 8/16 shade "0721" to "0815", and both ceremony days stay
        ' unshaded.
        If 방학식 = Date.MinValue OrElse 개학식 = Date.MinValue OrElse 개학식 <= 방학식 Then Return
        Dim d = 방학식.AddDays(1)
        While d < 개학식
            Dim f = d.ToString("MMdd")
            If SafeFieldExist(hwp, f) Then
                Try
                    hwp.MoveToField(f, False, True, False)
                    hwp.Run("TableCellShadeInc")
                Catch
                End Try
            End If
            d = d.AddDays(1)
        End While
    End Sub

#End Region

#Region "학사일정1_2 주차 칸"

    ''' <summary>학년행사 한 줄의 시수 — 시작·종료 교시가 다 있으면 (끝-시작+1), 시작만 있으면 1, 없으면 0.</summary>
    Private Function ParseEventSisu(row As DataRow) As Integer
        ' Only the first run of digits counts, so "3교시" gives 3 and "5-6교시" gives 5; null, DBNull
        ' or text without digits gives 0.
        Dim 교시 = Function(글 As Object) As Integer
                     Dim m = Regex.Match(If(글 Is Nothing OrElse IsDBNull(글), "", 글.ToString()), "\d+")
                     Return If(m.Success, CInt(m.Value), 0)
                 End Function
        Dim 시작 = If(row.Table.Columns.Contains("시작시간"), 교시(row("시작시간")), 0)
        Dim 끝 = If(row.Table.Columns.Contains("종료시간"), 교시(row("종료시간")), 0)
        ' For example, start 2 and end 4 give 3, start 3 with no end gives 1, and no start gives 0
        ' even when an end is set.
        If 시작 <= 0 Then Return 0
        If 끝 < 시작 Then Return 1
        Return 끝 - 시작 + 1
    End Function

    ''' <summary>
    ''' 양식의 주차 칸 글("3. 2- 3. 6", "7.25 ~ 8.25" 꼴)을 날짜 둘로 읽는다. 1학기 칸(기준 100대)은 그 학년도,
    ''' 2학기 칸(200대)은 1·2월이면 다음 해로 본다.
    ''' </summary>
    Private Function ParseFormPeriod(글 As String, calStartCol As Integer, ByRef 시작 As Date, ByRef 끝 As Date) As Boolean
        시작 = Date.MinValue : 끝 = Date.MinValue
        ' Spaces are optional, and either "-" or "~" may separate the two month.day pairs; text
        ' around the match is ignored.
        Dim m = Regex.Match(If(글, ""), "(\d{1,2})\s*\.\s*(\d{1,2})\s*[-~]\s*(\d{1,2})\s*\.\s*(\d{1,2})")
        If Not m.Success Then Return False
        Dim 해 As Integer
        ' If tyear does not parse as a number, the current calendar year is used.
        If Not Integer.TryParse(tyear, 해) Then 해 = DateTime.Now.Year
        Dim 날 = Function(월 As Integer, 일 As Integer) As Date
                    ' Only blocks based at 200 or more move January and February to the next year.
                    ' With year 2027, "1.2~1.6" gives 2028-01-02 to 2028-01-06. An impossible
                    ' month or day returns MinValue instead of throwing.
                    Dim y = If(calStartCol >= 200 AndAlso 월 < 3, 해 + 1, 해)
                    If 월 < 1 OrElse 월 > 12 OrElse 일 < 1 OrElse 일 > DateTime.DaysInMonth(y, 월) Then Return Date.MinValue
                    Return New Date(y, 월, 일)
                End Function
        시작 = 날(CInt(m.Groups(1).Value), CInt(m.Groups(2).Value))
        끝 = 날(CInt(m.Groups(3).Value), CInt(m.Groups(4).Value))
        ' Fails if either end is invalid or the period runs backwards, as in "8.25~7.25".
        Return 시작 > Date.MinValue AndAlso 끝 >= 시작
    End Function

    ''' <summary>
    ''' 한 학기 주차 칸을 채운다. 양식 주차 칸(기{기준+1}~기{기준+39})에 기간이 적혀 있으면 그 기간에 맞는 주차를
    ''' 찾아 넣고(슬롯주매핑), 비어 있으면 주차를 차례로 적는다. 줄마다 휴(평일 공휴일 수)·휴비(이름)·
    ''' 행(학년행사 시수 합)·행비(행사·학사 이름)·교·수(수업일수)를 넣고, (휴, 행, 교, 수) 합을 돌려준다.
    ''' </summary>
    Private Function MatchAndFillHaksa(hwp As Object, 기준 As Integer, gonghyuMap As Dictionary(Of Date, String),
                                       events As List(Of Tuple(Of Date, String, Integer)), weeks As List(Of 주차),
                                       holidays As List(Of Tuple(Of Date, String))) As Tuple(Of Integer, Integer, Integer, Integer)
        Dim 줄번호 As New List(Of Integer), 슬롯시작 As New List(Of Date), 슬롯끝 As New List(Of Date)
        For rr = 1 To 39
            Dim s, e As Date
            ' Names are "기" plus base+row in three digits, so base 100 scans "기101" to "기139";
            ' rows whose text does not parse are skipped.
            If ParseFormPeriod(SafeGetFieldText(hwp, "기" & (기준 + rr).ToString("D3")).Trim(), 기준, s, e) Then
                줄번호.Add(rr) : 슬롯시작.Add(s) : 슬롯끝.Add(e)
            End If
        Next
        Dim 짝 As New List(Of Tuple(Of Integer, 주차))
        If 줄번호.Count > 0 Then
            ' 맞춤 is indexed in parallel with 줄번호, and a negative entry leaves that row unfilled.
            Dim 맞춤 = 학사일정계산기.슬롯주매핑(슬롯시작, 슬롯끝, weeks.Select(Function(w) w.시작).ToList())
            For i = 0 To 줄번호.Count - 1
                If 맞춤(i) >= 0 Then 짝.Add(Tuple.Create(줄번호(i), weeks(맞춤(i))))
            Next
        Else
            ' When no row holds a period, at most 39 weeks are placed in order, and each week's
            ' label is written into its period cell.
            For i = 0 To Math.Min(weeks.Count, 39) - 1
                짝.Add(Tuple.Create(i + 1, weeks(i)))
                TryPutField(hwp, "기" & (기준 + i + 1).ToString("D3"), weeks(i).라벨)
            Next
        End If

        Dim 휴계 = 0, 행계 = 0, 교계 = 0, 수계 = 0
        For Each p In 짝
            Dim n = (기준 + p.Item1).ToString("D3")
            Dim 거름 As New DateRangeFilter(Nothing) With {._period = p.Item2}
            ' Only weekday holidays count, so one falling on Saturday or Sunday adds to neither 휴
            ' nor 휴비.
            Dim 휴일 = gonghyuMap.Where(Function(kv) 거름.IsDateInPeriod(kv.Key) AndAlso
                                                  kv.Key.DayOfWeek <> DayOfWeek.Saturday AndAlso kv.Key.DayOfWeek <> DayOfWeek.Sunday) _
                                   .OrderBy(Function(kv) kv.Key).ToList()
            Dim 행사 = events.Where(AddressOf 거름.IsTripleInPeriod).ToList()
            Dim 학사 = holidays.Where(AddressOf 거름.IsPairInPeriod).ToList()
            Dim 행시수 = 행사.Sum(Function(x) x.Item3)
            Dim 수 = p.Item2.수업일수
            TryPutField(hwp, "휴" & n, If(휴일.Count > 0, 휴일.Count.ToString(), ""))
            ' Distinct lists a repeated holiday name once, but the count keeps every day. Two
            ' weekdays named alike give 휴 = 2 and a single name.
            TryPutField(hwp, "휴비" & n, String.Join(", ", 휴일.Select(Function(kv) kv.Value).Distinct()))
            TryPutField(hwp, "행" & n, If(행시수 > 0, 행시수.ToString(), ""))
            ' School-calendar names come before grade-event names, and a name found in both
            ' appears once.
            TryPutField(hwp, "행비" & n, String.Join(", ", 학사.Select(Function(x) x.Item2).Concat(행사.Select(Function(x) x.Item2)).Distinct()))
            ' 교 and 수 both receive the week's 수업일수, so their two totals are always equal.
            TryPutField(hwp, "교" & n, 수.ToString())
            TryPutField(hwp, "수" & n, 수.ToString())
            휴계 += 휴일.Count : 행계 += 행시수 : 교계 += 수 : 수계 += 수
        Next
        ' The totals cover only the rows that were paired with a week.
        Return Tuple.Create(휴계, 행계, 교계, 수계)
    End Function

#End Region

End Class
End Namespace
