' Decides whether the current 학반키, or a given one, is in a comma-separated list kept as one
' school-wide grade setting on the server, and writes changes back to that setting. 서버목록 is the
' single read path: it caches the parsed set for 60 seconds, and after a failed load it returns
' Nothing for another 60 seconds without retrying. Callers read Nothing as "server unavailable",
' and only the parameterless 담당인가 then falls back to a local EasyEduDb setting. 서버에반영 forces a
' fresh read, edits a copy and replaces the cache only when the save succeeds.
Imports DevExpress.WindowsMailClient.Win.Data.EasyEduDb

Namespace Services
Public Module GyomuRole
    Private Const 교무연구설정키 As String = "학교.교무연구학반"
    Private Const 교무연구학년슬롯 As Integer = 1   ' 학교 단위 설정이므로 1학년 슬롯에 저장
    ''' <summary>
    ''' Serves both as the cache lifetime and as the back-off after a failed load.
    ''' </summary>
    Private Const 교무연구캐시초 As Integer = 60

    ' 60초 캐시
    Private _cache As HashSet(Of String) = Nothing
    Private _cacheAt As Date = Date.MinValue
    ''' <summary>
    ''' Time of the last failed load; unforced reads within 교무연구캐시초 of it return Nothing without
    ''' calling the server.
    ''' </summary>
    Private _failAt As Date = Date.MinValue

    Private Function 시도() As String
        Return (gCity & "").Trim()
    End Function

    Private Function 학교() As String
        Dim s As String = (gSchool & "").Trim()
        If s = "" Then Return ""
        ' Appends the suffix only when it is missing, so "X" and "X초등학교" produce the same school
        ' value.
        If s.EndsWith("초등학교") Then Return s
        Return s & "초등학교"
    End Function

    ''' <summary>현재 접속 학반키</summary>
    Public Function 내학반키() As String
        Try
            Return (MyId() & "").Trim()
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>교무연구 담당 학반키 목록을 반환. 60초 캐시. 실패 시 Nothing(=로컬 폴백).</summary>
    Public Function 서버목록(Optional 강제 As Boolean = False) As HashSet(Of String)
        ' A set cached 59 seconds ago is returned as is; at 60 seconds or more, or when 강제 is
        ' True, it is reloaded.
        If Not 강제 AndAlso _cache IsNot Nothing AndAlso (Date.Now - _cacheAt).TotalSeconds < 교무연구캐시초 Then
            Return _cache
        End If
        If Not 강제 AndAlso (Date.Now - _failAt).TotalSeconds < 교무연구캐시초 Then
            Return Nothing
        End If
        Try
            ' Missing 시도 or 학교 returns Nothing without setting _failAt, so the check repeats on
            ' every call.
            If 시도() = "" OrElse 학교() = "" Then Return Nothing
            If Not EduApiClient.UseServerApi() Then Return Nothing
            Dim d = EduApiClient.GradeSettingLoad(시도(), 학교(), gYear, 교무연구학년슬롯)
            If d Is Nothing Then
                _failAt = Date.Now
                Return Nothing
            End If
            ' A missing key gives an empty set, which counts as a successful load and differs from
            ' Nothing; "a, ,b" becomes {"a","b"}.
            Dim raw As String = If(d.ContainsKey(교무연구설정키), d(교무연구설정키), "")
            Dim s As New HashSet(Of String)(StringComparer.Ordinal)
            For Each k As String In raw.Split(New Char() {","c})
                If k.Trim() <> "" Then s.Add(k.Trim())
            Next
            _cache = s
            _cacheAt = Date.Now
            Return s
        Catch
            _failAt = Date.Now
            Return Nothing
        End Try
    End Function

    ''' <summary>담당 여부. 서버 성공 시 캐시 기준. 서버 실패 시 로컬 EasyEduDb '교무연구담당' 폴백.</summary>
    Public Function 담당인가() As Boolean
        Dim k As String = 내학반키()
        Dim s As HashSet(Of String) = 서버목록()
        ' When the server list is available, an empty key is never 담당 and the local setting is
        ' ignored.
        If s IsNot Nothing Then Return (k <> "" AndAlso s.Contains(k))
        Try
            Return (DevExpress.WindowsMailClient.Win.Data.EasyEduDb.GetSetting("교무연구담당", "") = "1")
        Catch
            Return False
        End Try
    End Function

    ' 특정 학반키 담당 여부. 서버 목록에 포함 여부.
    Public Function 담당인가(학반키 As String) As Boolean
        Dim k As String = (학반키 & "").Trim()
        If k = "" Then Return False
        Dim s As HashSet(Of String) = 서버목록()
        ' No local fallback here: if the server list is unavailable the answer is False.
        Return (s IsNot Nothing AndAlso s.Contains(k))
    End Function

    ''' <summary>현재 접속 학반의 담당 상태를 서버에 반영</summary>
    Public Function 서버에반영(켜기 As Boolean) As Boolean
        Return 서버에반영(켜기, 내학반키())
    End Function

    ''' <summary>임의 학반의 담당 상태를 서버에 반영.</summary>
    Public Function 서버에반영(켜기 As Boolean, 학반키 As String) As Boolean
        Try
            Dim k As String = (학반키 & "").Trim()
            If k = "" Then Return False
            ' The forced read bypasses both the cache and the failure window, so the edit starts
            ' from the server's current list.
            Dim s As HashSet(Of String) = 서버목록(True)   ' 강제 조회
            If s Is Nothing Then Return False
            ' Edits a copy so that a failed save leaves the cached set untouched.
            s = New HashSet(Of String)(s, StringComparer.Ordinal)
            Dim changed As Boolean = If(켜기, s.Add(k), s.Remove(k))
            Dim by As String = k & " " & gTeacher
            ' changed 여부와 무관하게 항상 저장
            Dim ok = EduApiClient.GradeSettingSave(시도(), 학교(), gYear, 교무연구학년슬롯,
                                      교무연구설정키, String.Join(",", s.OrderBy(Function(x) x)), by)
            ' Only a successful save replaces the cache and restarts its 60-second window; failure
            ' or an exception returns False.
            If ok Then
                _cache = s
                _cacheAt = Date.Now
                Return True
            End If
        Catch
        End Try
        Return False
    End Function

    ''' <summary>현재 담당 학반 콤마 목록(설정 화면 표시용)</summary>
    Public Function 목록글() As String
        Dim s As HashSet(Of String) = 서버목록()
        ' An unavailable list and an empty list both show as "".
        If s Is Nothing OrElse s.Count = 0 Then Return ""
        Return String.Join(", ", s.OrderBy(Function(x) x))
    End Function

End Module
End Namespace
