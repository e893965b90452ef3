Imports DevExpress.WindowsMailClient.Win.Modules.YearTime

Namespace Modules.Weekly

''' <summary>
''' 교과 차시가 연간시간표에서 놓인 날짜들 — (학기, 교과코드)마다 시간표 순서대로.
''' 차시 n 번째 줄은 n 번째 날짜를 받는다 (관련영역 편집·자동 배정의 날짜 라벨).
''' 창체 세부(자·동·진 …)는 나뉘지 않은 "창" 칸도, 1·2학년 통합은 바·슬·즐 칸도 그 과목 수업으로 센다.
''' </summary>
Public Class SubjectDateMapper
    Private ReadOnly thak As Integer, ban As Integer, year As String, baSplit As Boolean
    Private ReadOnly _weeks As New Dictionary(Of String, List(Of YearGridWeek))(StringComparer.Ordinal)
    Private Shared ReadOnly 창체코드 As New HashSet(Of String) From {"종", "창", "자", "동", "봉", "진", "입"}

    Public Sub New(thak As Integer, ban As Integer, 연도 As String, baSplit As Boolean)
        Me.thak = thak : Me.ban = Math.Max(1, ban) : Me.year = 연도 : Me.baSplit = baSplit
    End Sub

    ' 그 과목 칸으로 셀 시간표 글자들
    Private Function 맞는글자(code As String) As HashSet(Of String)
        Dim s As New HashSet(Of String) From {code}
        If 창체코드.Contains(code) Then s.Add("창")
        If code = "통" AndAlso thak <= 2 AndAlso Not baSplit Then s.Add("바") : s.Add("슬") : s.Add("즐")
        Return s
    End Function

    ''' <summary>시간표 칸 (날짜, 교시) — 학기 안 날짜·교시 순</summary>
    Public Function Entries(학기 As String, code As String) As List(Of YearGridEntry)
        Dim sem As String = If(If(학기, "").Contains("2"), "2학기", "1학기")
        Dim weeks As List(Of YearGridWeek) = Nothing
        If Not _weeks.TryGetValue(sem, weeks) Then
            weeks = YearGridDbReader.ReadWeeks(thak, ban, sem, year)
            _weeks(sem) = weeks
        End If
        Return YearGridDbReader.FlattenEntries(weeks, 맞는글자(If(code, "").Trim()), False).
            OrderBy(Function(e) e.EntryDate).ThenBy(Function(e) e.Period).ToList()
    End Function

    ''' <summary>날짜 라벨 "M.dd" (학년행사 날짜와 같은 꼴)</summary>
    Public Function DatesFor(학기 As String, code As String) As List(Of String)
        Return Entries(학기, code).Select(Function(e) e.EntryDate.Month & "." & e.EntryDate.ToString("dd")).ToList()
    End Function

    ''' <summary>수업 자리 라벨 "M.dd-교시" (같은 날 여러 교시를 교시 순으로 가른다)</summary>
    Public Function DateSlotsFor(학기 As String, code As String) As List(Of String)
        Return Entries(학기, code).Select(Function(e) e.EntryDate.Month & "." & e.EntryDate.ToString("dd") & "-" & e.Period).ToList()
    End Function
End Class

End Namespace
