' Uploads the school's shared data to the web server on demand. Every public entry point shows a
' confirmation dialog and then asks for the user's password before it uploads anything. After a
' successful upload it records a received stamp and writes a share audit entry. The bundle path
' also requires the current user to be the owner of OWNER_KEY, and it sends each item through
' PushForce, which turns local tables into row dictionaries. The grade event, jeondam and bigyo
' paths have no owner check. Errors from the IP lookup, the stamp and the audit are swallowed, so
' they never change the returned result.
Imports DevExpress.WindowsMailClient.Win.Forms
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Services
''' <summary>
''' 학교 공통자료(주관자=담당자) 실시간 강제 공유. 웹 Save*ToWeb 로 서버에 올리고 수신 스탬프와 감사로그를 남긴다.
''' </summary>
Public Module SchoolCommonShare
    ''' <summary>소유(담당자) 확인용 owner 키.</summary>
    Public Const OWNER_KEY As String = "schooldata"

    ''' <summary>단일 항목 실시간 적용 — 가드 후 푸시. owner 담당자만.</summary>
    Public Function ForceShareWithGate(ByVal owner As System.Windows.Forms.IWin32Window, ByVal item As String, ByVal title As String, ByVal lead As String, ByVal detail As String) As Boolean
        ' Wraps the single item in a one-element array so it goes through the same owner gate,
        ' confirmation, per-item stamp and audit, and failure message as a bundle.
        Return ForceShareBundleWithGate(owner, New String() {item}, title, lead, detail)
    End Function

    ''' <summary>
    ''' 번들 실시간 적용 — 항목별로 푸시하고, 하나라도 실패하면 실패 목록을 알린 뒤 False 반환.
    ''' </summary>
    Public Function ForceShareBundleWithGate(ByVal owner As System.Windows.Forms.IWin32Window, ByVal items As String(), ByVal title As String, ByVal lead As String, ByVal detail As String) As Boolean
        ' A null or empty list returns False before any message or dialog is shown.
        If items Is Nothing OrElse items.Length = 0 Then Return False
        If Not SchoolShareState.CanForce(OWNER_KEY) Then
            Dim own = SchoolShareState.GetOwner(OWNER_KEY)
            ' With no recorded owner (a null tuple or an empty Item1), the message asks the user
            ' to appoint an owner. Otherwise it names the owner using Item2.
            Dim msg As String = If(own Is Nothing OrElse own.Item1 = "", "학교 공통자료는 담당자만 바꿀 수 있습니다 — [학교 전체 공유]에서 담당자를 지정해 주세요.", "학교 공통자료는 담당자('" & own.Item2 & "')만 바꿀 수 있습니다.")
            EduMsg.Show(msg, "담당자만 가능", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
            Return False
        End If
        ' The steps run in order: owner gate, then confirmation, then password. Cancelling or
        ' failing at any step returns False before anything is pushed.
        If Not RealtimeConfirmForm.Ask(title, lead, detail, "실시간 적용", owner) Then Return False
        If Not ShareGuard.VerifyMyPassword(title) Then Return False
        Dim ip As String = ""
        ' If the IP lookup fails, ip stays "" and the audit is still written with that empty
        ' value.
        Try : ip = ServerApiClient.GetMyPublicIp() : Catch : End Try
        Dim failed As New System.Collections.Generic.List(Of String)()
        ' Items are pushed one after another, and a failure does not stop the rest. For
        ' {"haksa","sisu"} where sisu fails, haksa is still uploaded, stamped and audited, the
        ' message lists "sisu (reason)", and the function returns False.
        For Each it As String In items
            Dim r As String = PushForce(it)
            If r = "OK" Then
                Try
                    ' Stores the item's current share-info Stamp as its received stamp. Any
                    ' failure here is ignored, so the item still counts as a success.
                    SchoolShareState.SetReceivedStamp(it, SchoolShareState.GetShareInfo(it).Stamp)
                Catch : End Try
                ' Bundle audits use scope "school" with 0 in the numeric argument.
                Try : EasyEduWebApi.WriteShareAudit(it, "school", 0, ip) : Catch : End Try
            Else
                failed.Add(it & " (" & r & ")")
            End If
        Next
        If failed.Count > 0 Then
            EduMsg.Show("일부 항목 실시간 적용 실패: " & String.Join(", ", failed), "오류", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
            Return False
        End If
        Return True
    End Function

    ''' <summary>학년행사 실시간 적용(학년 행사 전체 스냅샷 교체).</summary>
    Public Function ForceShareHangsaGrade(ByVal owner As System.Windows.Forms.IWin32Window, ByVal 학년 As Integer, ByVal title As String, ByVal lead As String, ByVal detail As String) As Boolean
        ' There is no owner gate here, unlike ForceShareBundleWithGate.
        If Not RealtimeConfirmForm.Ask(title, lead, detail, "실시간 적용", owner) Then Return False
        If Not ShareGuard.VerifyMyPassword(title) Then Return False
        Dim ip As String = ""
        Try : ip = ServerApiClient.GetMyPublicIp() : Catch : End Try
        Dim res As String
        ' An exception while reading or uploading becomes an "오류: " string, so it reaches the same
        ' failure message as a non-OK server reply.
        Try
            Dim dt = Data.EasyEduDb.Get학년행사(학년)
            res = EasyEduWebApi.Save학년행사ToWeb(학년, dt, True)
        Catch ex As System.Exception
            res = "오류: " & ex.Message
        End Try
        If res <> "OK" Then
            EduMsg.Show("실시간 적용 실패: " & res, "오류", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
            Return False
        End If
        Try
            ' The stamp key is "hangsa" whatever the grade. The grade itself is recorded only in
            ' the audit, with scope "grade".
            SchoolShareState.SetReceivedStamp("hangsa", SchoolShareState.GetShareInfo("hangsa").Stamp)
        Catch : End Try
        Try : EasyEduWebApi.WriteShareAudit("hangsa", "grade", 학년, ip) : Catch : End Try
        Return True
    End Function

    ''' <summary>전담연간 실시간 적용.</summary>
    Public Function ForceShareJeondam(ByVal owner As System.Windows.Forms.IWin32Window, ByVal title As String, ByVal lead As String, ByVal detail As String) As Boolean
        If Not RealtimeConfirmForm.Ask(title, lead, detail, "실시간 적용", owner) Then Return False
        If Not ShareGuard.VerifyMyPassword(title) Then Return False
        Dim ip As String = ""
        Try : ip = ServerApiClient.GetMyPublicIp() : Catch : End Try
        Dim res As String
        ' Exceptions are turned into a reason string the same way as in the grade path.
        Try
            res = EasyEduWebApi.Save전담연간ToWeb(True)
        Catch ex As System.Exception
            res = "오류: " & ex.Message
        End Try
        If res <> "OK" Then
            EduMsg.Show("실시간 적용 실패: " & res, "오류", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
            Return False
        End If
        Try
            SchoolShareState.SetReceivedStamp("jeondam", SchoolShareState.GetShareInfo("jeondam").Stamp)
        Catch : End Try
        Try : EasyEduWebApi.WriteShareAudit("jeondam", "class", 0, ip) : Catch : End Try
        Return True
    End Function

    ''' <summary>
    ''' 비교과 실시간 적용 — 내 학반아이디로 웹에 업로드.
    ''' </summary>
    Public Function ForceShareBigyo(ByVal owner As System.Windows.Forms.IWin32Window, ByVal title As String, ByVal lead As String, ByVal detail As String) As Boolean
        If Not RealtimeConfirmForm.Ask(title, lead, detail, "실시간 적용", owner) Then Return False
        If Not ShareGuard.VerifyMyPassword(title) Then Return False
        ' 내 신분의 학반아이디로 업로드.
        Dim hakban As String = ""
        ' A failed read, Nothing and whitespace all end up as "". For example, " " trims to "" and
        ' sharing stops before the IP lookup.
        Try : hakban = Module_App.학반아이디 : Catch : End Try
        If hakban Is Nothing Then hakban = ""
        hakban = hakban.Trim()
        If hakban = "" Then
            EduMsg.Show("내 신분(학반아이디)을 확인할 수 없어 비교과를 공유할 수 없습니다.", "오류", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
            Return False
        End If
        Dim ip As String = ""
        Try : ip = ServerApiClient.GetMyPublicIp() : Catch : End Try
        ' Success is judged by the reply containing "웹 공유", not by it being equal to "OK".
        Dim resBigyo As String = EasyEduWebApi.Save비교과ToWeb(hakban)
        If Not resBigyo.Contains("웹 공유") Then
            EduMsg.Show("실시간 적용 실패: " & resBigyo, "오류", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
            Return False
        End If
        ' Unlike the other paths, the stamp is built locally: the current time to the minute, a
        ' space, then 외부아이디.
        Dim stamp As String = System.DateTime.Now.ToString("yyyy-MM-dd HH:mm") & " " & AppSettings.외부아이디()
        Try : SchoolShareState.SetReceivedStamp("bigyo", stamp) : Catch : End Try
        Try : EasyEduWebApi.WriteShareAudit("bigyo", "class", 0, ip) : Catch : End Try
        ' Raises the local 비교과 change event after the stamp and audit. Any exception from it is
        ' ignored.
        Try : Data.EasyEduDb.Raise비교과Changed() : Catch : End Try
        Return True
    End Function

    ''' <summary>단일 항목 푸시 — 성공 "OK", 실패 사유 문자열 반환.</summary>
    Public Function PushForce(ByVal item As String) As String
        ' Year and school code are read once. Only haksa and gonghyu use them; the other two items
        ' pass just the True flag.
        Dim year As String = AppSettings.gYear
        Dim sc As String = AppSettings.gSchoolCode
        Select Case item
            Case "haksa"
                Dim dt = Data.EasyEduDb.Get학사일정(0)
                ' The row list and the 수업일수정보 text both come from the same table but are sent as
                ' separate arguments.
                Return EasyEduWebApi.Save학사일정ToWeb(0, year, sc, BuildHaksa(dt), Extract수업일수정보(dt), True)
            Case "gonghyu"
                Dim dt = Data.EasyEduDb.Get공휴일(0)
                Return EasyEduWebApi.Save공휴일ToWeb(0, year, sc, BuildGonghyu(dt), True)
            Case "schoolhangsa"
                Return EasyEduWebApi.Save학교행사ToWeb(True)
            Case "sisu"
                Return EasyEduWebApi.Save시수공유ToWeb(True)
        End Select
        ' An unknown item yields a message instead of "OK", so the bundle counts it as a failure.
        ' For example, "foo" gives "알 수 없는 항목: foo".
        Return "알 수 없는 항목: " & item
    End Function

    Private Function BuildHaksa(ByVal dt As System.Data.DataTable) As System.Collections.Generic.List(Of System.Collections.Generic.Dictionary(Of String, String))
        Dim list As New System.Collections.Generic.List(Of System.Collections.Generic.Dictionary(Of String, String))()
        If dt Is Nothing Then Return list
        For Each r As System.Data.DataRow In dt.Rows
            ' The 수업일수정보 row is left out here because Extract수업일수정보 sends its 비고 separately.
            If SafeCol(r, "항목명") = "수업일수정보" Then Continue For
            Dim m As New System.Collections.Generic.Dictionary(Of String, String)()
            m("항목명") = SafeCol(r, "항목명") : m("날짜") = SafeCol(r, "날짜") : m("요일") = SafeCol(r, "요일")
            list.Add(m)
        Next
        Return list
    End Function

    Private Function Extract수업일수정보(ByVal dt As System.Data.DataTable) As String
        If dt Is Nothing Then Return ""
        For Each r As System.Data.DataRow In dt.Rows
            ' Only the first matching row's 비고 is used. Later duplicates are ignored, and if there
            ' is no match the result is "".
            If SafeCol(r, "항목명") = "수업일수정보" Then Return SafeCol(r, "비고")
        Next
        Return ""
    End Function

    Private Function BuildGonghyu(ByVal dt As System.Data.DataTable) As System.Collections.Generic.List(Of System.Collections.Generic.Dictionary(Of String, String))
        Dim list As New System.Collections.Generic.List(Of System.Collections.Generic.Dictionary(Of String, String))()
        If dt Is Nothing Then Return list
        For Each r As System.Data.DataRow In dt.Rows
            Dim m As New System.Collections.Generic.Dictionary(Of String, String)()
            ' Each row becomes a four-key dictionary. A missing column or a null value gives ""
            ' for that key.
            m("날짜") = SafeCol(r, "날짜") : m("요일") = SafeCol(r, "요일") : m("휴일명") = SafeCol(r, "휴일명") : m("비고") = SafeCol(r, "비고")
            list.Add(m)
        Next
        Return list
    End Function

    Private Function SafeCol(ByVal r As System.Data.DataRow, ByVal col As String) As String
        Try
            ' A missing column, a DBNull value or any exception while reading gives "", so the
            ' builders never see Nothing.
            If r.Table.Columns.Contains(col) AndAlso Not IsDBNull(r(col)) Then Return r(col).ToString()
        Catch
        End Try
        Return ""
    End Function

End Module
End Namespace
