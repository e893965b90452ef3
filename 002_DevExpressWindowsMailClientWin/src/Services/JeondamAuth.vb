Namespace Services
    ''' <summary>
    ''' 전담 시간표 편집권·로그인 확인. 전담 선생님 계정 = 학반아이디 "전-이름"(EzAccountClient),
    ''' 로그인 허용 = 서버 정본 명부(학반 목록)에 있음.
    ''' </summary>
    Public NotInheritable Class JeondamAuth
        Private Sub New()
        End Sub

        ''' <summary>로그인한 선생님(myName)의 시간표인가.</summary>
        Public Shared Function IsMine(myName As String, teacherName As String) As Boolean
            Dim a = JeondamRosterSync.BareName(myName, "전-")
            Return a <> "" AndAlso a = JeondamRosterSync.BareName(teacherName, "전-")
        End Function

        ''' <summary>그 선생님 로그인 비밀번호가 맞으면 True(틀린 횟수가 많으면 EzAccountClient.LastWasLocked).</summary>
        Public Shared Function Verify(teacherName As String, pw As String) As Boolean
            Return EzAccountClient.Verify("전-" & JeondamRosterSync.BareName(teacherName, "전-"), If(pw, "").Trim())
        End Function

        ''' <summary>비밀번호로 잠긴 선생님 1, 비밀번호 없음 0, 확인 못 함 -1.</summary>
        Public Shared Function 잠겼나(teacherName As String) As Integer
            Return EzAccountClient.Exists("전-" & JeondamRosterSync.BareName(teacherName, "전-"))
        End Function

        ''' <summary>전담 선생님 로그인 허용 검사 — 통과 "", 아니면 안내 문구. 명부를 못 읽으면 막지 않는다.</summary>
        Public Shared Function 로그인검사(teacherNameOrId As String) As String
            Dim nm = JeondamRosterSync.BareName(teacherNameOrId, "전-")
            Dim roster = JeondamRosterSync.GetRoster(AppSettings.gCity, AppSettings.gSchool, AppSettings.gYear)
            If nm = "" OrElse roster Is Nothing OrElse roster.Count = 0 OrElse roster.Contains(nm) Then Return ""
            Return "정본 명단에 '" & nm & "' 전담 선생님이 없습니다." & Environment.NewLine &
                   "[학반/전담/비교과 편성]에서 먼저 등록해 주십시오."
        End Function

        ''' <summary>담임(학년-반) 로그인 허용 검사 — 명부의 그 학년에 반이 있으면 "". 명부를 못 읽으면 막지 않는다.</summary>
        Public Shared Function 담임로그인검사(hak As Integer, ban As Integer) As String
            Dim rows = EduApiClient.GradeClassLoad(If(AppSettings.gCity, ""), If(AppSettings.gSchool, ""))
            If rows Is Nothing Then Return ""
            Dim bans As New HashSet(Of Integer)
            For Each r In rows
                Dim g As String = Nothing, c As String = Nothing
                r.TryGetValue("grade", g) : r.TryGetValue("class", c)
                If FirstNum(g) <> hak OrElse If(g, "").Contains("전담") OrElse If(g, "").Contains("비교과") Then Continue For
                If FirstNum(c) > 0 Then bans.Add(FirstNum(c))
            Next
            If bans.Count = 0 OrElse bans.Contains(ban) Then Return ""
            Return "정본 명단에 " & hak & "학년 " & ban & "반이 없습니다." & Environment.NewLine &
                   "[학반/전담/비교과 편성]에서 먼저 입력해 주십시오."
        End Function

        Private Shared Function FirstNum(t As String) As Integer
            Dim n As Integer
            Integer.TryParse(New String(If(t, "").SkipWhile(Function(ch) Not Char.IsDigit(ch)).TakeWhile(AddressOf Char.IsDigit).ToArray()), n)
            Return n
        End Function

    End Class
End Namespace
