Namespace Forms
''' <summary>
''' 명단 문지기 — 정본 명단(학반 목록)에서 전담·비교과 등록 수를 센다.
''' "한 번 가서 확인", 나온 숫자를 화면 여러 곳이 돌려 쓴다.
''' </summary>
Public Module RosterGate

    ''' <summary>
    ''' 정본 명단에서 전담·비교과 등록 수 확인.
    ''' 성공하면 True, 명단을 못 읽으면 False (조용히 건너뜀 — 차단 금지).
    ''' </summary>
    Public Function Count전담비교과(ByRef 전담수 As Integer, ByRef 비교과수 As Integer) As Boolean
        전담수 = 0 : 비교과수 = 0
        Try
            ' A missing city or school is sent as an empty string.
            Dim rows = DevExpress.WindowsMailClient.Win.Services.EduApiClient.GradeClassLoad(If(AppSettings.gCity, ""), If(AppSettings.gSchool, ""))
            If rows Is Nothing Then Return False
            For Each row In rows
                Dim g As String = Nothing, c As String = Nothing
                row.TryGetValue("grade", g) : row.TryGetValue("class", c)
                ' Rows with a blank class are not counted, whatever their grade.
                If If(c, "").Trim() = "" Then Continue For
                If g = "전담" Then 전담수 += 1
                If g = "비교과" Then 비교과수 += 1
            Next
            Return True
        Catch
            ' Any exception is treated as an unreadable roster, so the caller does not block.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 전담·비교과 부족 시 사용자에게 보여줄 안내문. 충족이면 빈 문자열.
    ''' (호출부마다 문구 따로 두면 어긋나니 한 군데)
    ''' </summary>
    Public Function 부족안내문() As String
        Dim 전담수, 비교과수 As Integer
        ' When set to 1, both counts are forced to zero, so the message lists both missing kinds.
        If Environment.GetEnvironmentVariable("EASYEDU_ROSTERGATE_FORCE") = "1" Then
            전담수 = 0 : 비교과수 = 0   '품질검증 — 실제 명단 무관하게 "전담·비교과 없음" 강제
        ElseIf Not Count전담비교과(전담수, 비교과수) Then
            Return ""   '명단을 못 읽으면 막지 않는다
        End If
        ' An empty result means either nothing is missing or the roster could not be read. Callers
        ' cannot tell these apart.
        If 전담수 > 0 AndAlso 비교과수 > 0 Then Return ""

        Dim 빠진 As New List(Of String)
        If 전담수 = 0 Then 빠진.Add("전담교사")
        If 비교과수 = 0 Then 빠진.Add("비교과")
        Return "정본 명단에 " & String.Join("·", 빠진) & " 등록이 없습니다." & Environment.NewLine &
               "[학반/전담/비교과 편성]에서 먼저 입력해 주십시오."
    End Function

End Module
End Namespace
