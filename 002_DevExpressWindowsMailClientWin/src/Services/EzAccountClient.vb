Namespace Services
    ''' <summary>
    ''' 학반 비밀번호 계정(통합DB 서버) — EduApiClient 와 같은 서버의 /api/account/*.
    ''' 아이디 = 학반아이디("3-2", "전-이름", "비-이름"). 시도·학교를 안 주면 지금 학교(AppSettings).
    ''' 마지막 호출의 결과 문구·잠김·지원계정 여부는 LastMsg / LastNote / LastWasLocked / LastWasSupport.
    ''' </summary>
    Public NotInheritable Class EzAccountClient
        ''' <summary>
        ''' The constructor is private, so all access goes through the shared members.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' These four fields are shared by every caller, and each Ask overwrites them. Read them
        ''' right after the call whose result you need.
        ''' </summary>
        Private Shared _msg As String = ""
        Private Shared _note As String = ""
        Private Shared _locked As Boolean
        Private Shared _support As Boolean

        ''' <summary>
        ''' This reports the message from the most recent Ask. It is empty after a request that got
        ''' no reply.
        ''' </summary>
        Public Shared Function LastMsg() As String
            Return _msg
        End Function

        Public Shared Function LastNote() As String
            Return _note
        End Function

        Public Shared Function LastWasLocked() As Boolean
            Return _locked
        End Function

        Public Shared Function LastWasSupport() As Boolean
            Return _support
        End Function

        ''' <summary>서버에 보내고 결과 문구들을 기록. 무응답이면 Nothing(LastNote="통신 실패 …").</summary>
        Private Shared Function Ask(path As String, sido As String, school As String, id As String, more As Dictionary(Of String, String)) As System.Text.Json.JsonElement?
            ' sido and id are trimmed, and Nothing becomes "". school always passes through
            ' EduApiClient.FullSchool.
            Dim req As New Dictionary(Of String, String) From {
                {"sido", If(sido, "").Trim()}, {"school", EduApiClient.FullSchool(school)}, {"id", If(id, "").Trim()}}
            If more IsNot Nothing Then
                ' Extra entries overwrite base keys with the same name, and Nothing values are
                ' sent as "".
                For Each kv In more : req(kv.Key) = If(kv.Value, "") : Next
            End If
            ' These are cleared before sending, so a failed call never shows the previous call's
            ' message or flags. _note is set on both paths below.
            _msg = "" : _locked = False : _support = False
            Dim r = EduApiClient.ApiJson("/api/account/" & path, req)
            If Not r.HasValue Then
                ' The note combines a fixed prefix with EduApiClient.LastServerError, so it
                ' describes the failure that just happened.
                _note = "통신 실패: " & EduApiClient.LastServerError
                Return Nothing
            End If
            _note = EduApiClient.JStr(r.Value, "note")
            _msg = EduApiClient.JStr(r.Value, "msg")
            ' Each flag is True only when the field text is exactly "true". A missing field or any
            ' other text gives False.
            _locked = EduApiClient.JStr(r.Value, "locked") = "true"
            _support = EduApiClient.JStr(r.Value, "support") = "true"
            Return r
        End Function

        ''' <summary>비밀번호 있음 1, 없음 0, 서버에 못 닿음 -1.</summary>
        Public Shared Function ExistsAt(sido As String, school As String, id As String) As Integer
            Dim r = Ask("exists", sido, school, id, Nothing)
            ' Any reply that JOk rejects, not only a missing one, gives −1.
            If Not EduApiClient.JOk(r) Then Return -1
            ' 1 is returned only when the "exists" field reads exactly "true". Every other value
            ' gives 0.
            Return If(EduApiClient.JStr(r.Value, "exists") = "true", 1, 0)
        End Function

        Public Shared Function Exists(id As String) As Integer
            ' The current school is taken from AppSettings.gCity and AppSettings.gSchool.
            Return ExistsAt(AppSettings.gCity, AppSettings.gSchool, id)
        End Function

        ''' <summary>맞으면 True. 여러 번 틀려 잠기면 False 이고 LastWasLocked = True.</summary>
        Public Shared Function VerifyAt(sido As String, school As String, id As String, pw As String) As Boolean
            ' The password travels as the "pw" field. After a False result, check LastWasLocked to
            ' tell a lockout from a plain mismatch.
            Return EduApiClient.JOk(Ask("verify", sido, school, id, New Dictionary(Of String, String) From {{"pw", pw}}))
        End Function

        Public Shared Function Verify(id As String, pw As String) As Boolean
            Return VerifyAt(AppSettings.gCity, AppSettings.gSchool, id, pw)
        End Function

        ''' <summary>새 비밀번호 등록(이미 있으면 실패).</summary>
        Public Shared Function Make(id As String, pw As String) As Boolean
            ' There is no overload that takes a region or school, so the password is always made
            ' at the current school.
            Return EduApiClient.JOk(Ask("make", AppSettings.gCity, AppSettings.gSchool, id, New Dictionary(Of String, String) From {{"pw", pw}}))
        End Function

        ''' <summary>비밀번호 정하기/바꾸기 — 이미 있으면 oldPw 가 맞아야 한다.</summary>
        Public Shared Function SetPwAt(sido As String, school As String, id As String, oldPw As String, newPw As String) As Boolean
            ' The old and new passwords are sent together under the keys oldPw and newPw.
            Return EduApiClient.JOk(Ask("setpw", sido, school, id, New Dictionary(Of String, String) From {{"oldPw", oldPw}, {"newPw", newPw}}))
        End Function

        Public Shared Function SetPw(id As String, oldPw As String, newPw As String) As Boolean
            Return SetPwAt(AppSettings.gCity, AppSettings.gSchool, id, oldPw, newPw)
        End Function

        ''' <summary>지금 비밀번호가 맞으면 지운다.</summary>
        Public Shared Function DeletePwAt(sido As String, school As String, id As String, pw As String) As Boolean
            ' The current password travels as "pw", and the server decides from it whether the
            ' delete goes ahead.
            Return EduApiClient.JOk(Ask("deletepw", sido, school, id, New Dictionary(Of String, String) From {{"pw", pw}}))
        End Function

        Public Shared Function DeletePw(id As String, pw As String) As Boolean
            Return DeletePwAt(AppSettings.gCity, AppSettings.gSchool, id, pw)
        End Function

        ''' <summary>비밀번호 지우기 링크를 메일로 보내 달라는 요청.</summary>
        Public Shared Function ForgetRequest(id As String, email As String, note As String) As Boolean
            ' email and note are sent as extra fields alongside the current school and id.
            Return EduApiClient.JOk(Ask("forget", AppSettings.gCity, AppSettings.gSchool, id, New Dictionary(Of String, String) From {{"email", email}, {"note", note}}))
        End Function

        ''' <summary>이 학반 비밀번호에 있었던 일(오래된 것부터). 실패 Nothing.</summary>
        Public Shared Function PwHistory(id As String, note As String) As List(Of String)
            Dim r = Ask("history", AppSettings.gCity, AppSettings.gSchool, id, New Dictionary(Of String, String) From {{"note", note}})
            ' Nothing is returned only when JOk rejects the reply.
            If Not EduApiClient.JOk(r) Then Return Nothing
            Dim lst As New List(Of String)
            Dim arr As System.Text.Json.JsonElement
            ' If "items" is missing or is not an array, the result is an empty list rather than
            ' Nothing.
            If r.Value.TryGetProperty("items", arr) AndAlso arr.ValueKind = System.Text.Json.JsonValueKind.Array Then
                For Each e In arr.EnumerateArray()
                    ' String elements are taken as their text, and other kinds as raw JSON. For
                    ' example, the number 3 becomes "3".
                    lst.Add(If(e.ValueKind = System.Text.Json.JsonValueKind.String, e.GetString(), e.GetRawText()))
                Next
            End If
            Return lst
        End Function

        ''' <summary>학교 등록번호 견주기: 맞음 1, 다름 0, 서버에 못 닿음 -1.</summary>
        Public Shared Function RegnoCheck(sido As String, school As String, regno As String) As Integer
            ' An empty id is sent, so the check concerns the school alone.
            Dim r = Ask("regno", sido, school, "", New Dictionary(Of String, String) From {{"regno", regno}})
            ' Unlike ExistsAt, a missing reply (−1) is kept apart from a rejected one (0).
            If Not r.HasValue Then Return -1
            Return If(EduApiClient.JOk(r), 1, 0)
        End Function

    End Class
End Namespace
