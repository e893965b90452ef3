' Keeps the per-grade settings agreed among teachers of the same grade on the server as strings,
' with one in-memory cache tagged by the grade it was loaded for. Reads come from LoadNow or from
' the cache through 캐시값, and fall back to 기본값 when the cache is empty or belongs to another grade.
' SaveBatch and Push write on background threads. Before saving, they read the current server
' values so a school chat notice goes out only when an existing non-empty value actually changes.
' CheckAsync compares the homeroom teacher's local split flags with the server and, on the UI
' thread, asks through 물어서맞추기 whether to adopt each differing server value locally.
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Services

''' <summary>
''' 동학년 합의(약속) — '주관자·단순 설정' 모델.
'''
''' 저장 구조: 서버 school_grade_setting (Push 로 upsert).
''' 판정      : 담임 본인 설정(로컬) ≠ 서버값 이면 물어서 맞춤.
''' 읽기     : 동학년 화면은 LoadNow() 로 서버값을 바로 본다(합의 판정 X).
'''            캐시에 값이 없으면 기본값.
''' 주의: 값은 '문자열'로 통일(불리언 "1"/"0", 숫자 문자열).
''' </summary>
Public Module GradeAgreement

    ' ── 키 상수 ──
    Public Const KEY_창체 As String = "창체분리"
    Public Const KEY_바슬즐 As String = "바슬즐분리"
    Public Const KEY_자시수 As String = "자시수"
    Public Const KEY_동시수 As String = "동시수"
    Public Const KEY_진시수 As String = "진시수"
    Public Const KEY_최대교시 As String = "최대교시"
    Public Const KEY_학자주당 As String = "학자주당"
    Public Const KEY_학자요일 As String = "학자요일"

    ''' <summary>
    ''' Indexes 0 to 4 map Monday to Friday, and 교시키 builds the per-day period keys from them, such
    ''' as index 0 giving "교시_월".
    ''' </summary>
    Private ReadOnly 요일글() As String = {"월", "화", "수", "목", "금"}
    ''' <summary>
    ''' A grade of -1 together with a Nothing cache means nothing has been loaded. SaveBatch swaps
    ''' in a new dictionary rather than editing this one, because it runs on a background thread.
    ''' </summary>
    Private _캐시 As Dictionary(Of String, String) = Nothing
    Private _캐시학년 As Integer = -1

    ' ── 기본값 (주어진 학년에 대한) ──
    Public Function 기본값(ByVal key As String, ByVal grade As Integer) As String
        ' Grades 1 and 2 count as lower grades, so 기본값(KEY_최대교시, 2) gives "5" while grade 3 gives
        ' "6".
        Dim 저학년 As Boolean = grade <= 2
        Select Case key
            Case KEY_창체    : Return "1"
            Case KEY_바슬즐  : Return "0"
            Case KEY_자시수
                ' Any grade outside 1 to 5, including 6, 0 or a negative number, takes the last
                ' branch and yields "62".
                Select Case grade
                    Case 1  : Return "70"
                    Case 2  : Return "55"
                    Case 3  : Return "68"
                    Case 4  : Return "65"
                    Case 5  : Return "64"
                    Case Else : Return "62"
                End Select
            Case KEY_동시수 : Return "16"
            Case KEY_진시수 : Return If(grade <= 4, "4", "5")
            Case KEY_최대교시 : Return If(저학년, "5", "6")
            Case KEY_학자주당 : Return "0"
            Case KEY_학자요일 : Return ""
            ' These Case expressions call 교시키, so they match "교시_월" to "교시_금". For Monday the
            ' defaults are "5" for grades 1 to 4 and "6" for grades 5 and 6. Tuesday and Thursday
            ' give 5 or 6, Wednesday gives 4 or 5, and Friday gives 4, 5 or 6 by the same grade
            ' bands.
            Case 교시키(0)   : Return If(저학년, "5", If(grade <= 4, "5", "6"))
            Case 교시키(1)   : Return If(저학년, "5", "6")
            Case 교시키(2)   : Return If(저학년, "4", "5")
            Case 교시키(3)   : Return If(저학년, "5", "6")
            Case 교시키(4)   : Return If(저학년, "4", If(grade <= 4, "5", "6"))
            ' An unknown key yields an empty string, which callers such as 최대교시 fail to parse and
            ' then treat as missing.
            Case Else             : Return ""
        End Select
    End Function

    Public Function 교시키(ByVal dayIdx As Integer) As String
        If dayIdx < 0 OrElse dayIdx > 4 Then Return ""
        Return "교시_" & 요일글(dayIdx)
    End Function

    ''' <summary>받은 값을 '캐시로' 쓴다(학년과 함께 보관).</summary>
    Public Sub 캐시올리기(ByVal d As Dictionary(Of String, String), ByVal grade As Integer)
        ' A Nothing argument leaves the existing cache and its grade untouched.
        If d Is Nothing Then Return
        ' The passed dictionary itself is kept; SaveBatch later replaces the cache with an updated
        ' copy, so the caller's object does not change.
        _캐시 = d
        _캐시학년 = grade
    End Sub

    Public Function 캐시값(ByVal key As String) As String
        Try
            ' A cache loaded for a different grade than the current gHaknyun reads as empty. An
            ' empty string always means "no value", so callers fall back to 기본값.
            If _캐시 Is Nothing OrElse _캐시학년 <> AppSettings.gHaknyun Then Return ""
            If _캐시.ContainsKey(key) Then Return _캐시(key)
        Catch
        End Try
        Return ""
    End Function

    Public Function 최대교시() As Integer
        ' With no matching cache and gHaknyun = 1, t becomes "5" and the result is 5. A
        ' non-numeric or non-positive value returns 0.
        Dim t As String = 캐시값(KEY_최대교시)
        If t = "" Then t = 기본값(KEY_최대교시, AppSettings.gHaknyun)
        Dim n As Integer
        If Integer.TryParse(t, n) AndAlso n > 0 Then Return n
        Return 0
    End Function

    Public Function 울타리교시(ByVal dayIdx As Integer) As Integer
        ' The result does not depend on dayIdx; every day gets the grade-wide maximum period.
        Return 최대교시()
    End Function

    ' =========================================================
    '  ★ 읽기 단일 창구 — 동학년 화면은 '무조건 여기'를 쓴다 (합의 판정 없음)
    '     해당 학년 행 전부(서버 school_grade_setting)를 한 번에. 못 받으면 Nothing.
    '     성공 시 캐시도 갱신.
    ' =========================================================
    Public Function LoadNow() As Dictionary(Of String, String)
        Try
            ' Nothing means "not received", either because the server API is off, the grade is
            ' outside 1 to 6, or the call threw. The cache is refreshed only when a dictionary
            ' comes back.
            If Not EduApiClient.UseServerApi() Then Return Nothing
            Dim g As Integer = AppSettings.gHaknyun
            If g < 1 OrElse g > 6 Then Return Nothing
            Dim d As Dictionary(Of String, String) = EduApiClient.GradeSettingLoad(시도(), 학교(), AppSettings.gYear, g)
            If d IsNot Nothing Then 캐시올리기(d, g)
            Return d
        Catch
            Return Nothing
        End Try
    End Function

    ' =========================================================
    '  읽기 유틸 (반영 다이얼로그 등)
    ' =========================================================
    Public Function 키이름(ByVal key As String) As String
        ' Gives readable labels for confirmation dialogs and chat notices. Per-day keys lose their
        ' prefix, so "교시_월" becomes "월요일 교시".
        Select Case key
            Case KEY_창체    : Return "창체"
            Case KEY_바슬즐  : Return "통합교과"
            Case KEY_자시수  : Return "자율자치 시수"
            Case KEY_동시수  : Return "동아리 시수"
            Case KEY_진시수  : Return "진로 시수"
            Case KEY_최대교시 : Return "최대 교시"
            Case KEY_학자주당 : Return "학자 주당"
            Case KEY_학자요일 : Return "학자 요일"
            Case Else
                If key.StartsWith("교시_") Then Return key.Replace("교시_", "") & "요일 교시"
                Return key
        End Select
    End Function

    Public Function 값이름(ByVal key As String, ByVal val As String) As String
        Select Case key
            ' Only "1" reads as split. Every other value, including an empty string, is shown as
            ' combined.
            Case KEY_창체   : Return If(val = "1", "분리(자·동·진)", "통합(창)")
            Case KEY_바슬즐 : Return If(val = "1", "분리(바·슬·즐)", "통합(통)")
            Case Else            : Return val
        End Select
    End Function

    ' =========================================================
    '  쓰기 — 여러 키를 서버(school_grade_setting)에 일괄 Push (upsert)
    ' =========================================================
    ''' <param name="결과알림">완료 후 (저장성공건, 실패건). 백그라운드 스레드에서 호출될 수 있음(없으면 무시).</param>
    Public Sub SaveBatch(ByVal 변경 As Dictionary(Of String, String), Optional ByVal 학년 As Integer = 0, Optional ByVal 결과알림 As Action(Of Integer, Integer) = Nothing)
        Try
            ' A null or empty batch returns without calling 결과알림.
            If 변경 Is Nothing OrElse 변경.Count = 0 Then Return
            ' With the server API off, every entry is reported as failed, as (0, 변경.Count).
            If Not EduApiClient.UseServerApi() Then
                If 결과알림 IsNot Nothing Then
                    Try : 결과알림.Invoke(0, 변경.Count) : Catch : End Try
                End If
                Return
            End If
            ' 학년 인자 우선, 없으면 담임 본인 학년.
            Dim grade As Integer = If(학년 >= 1 AndAlso 학년 <= 6, 학년, AppSettings.gHaknyun)
            If grade < 1 OrElse grade > 6 Then Return
            ' All network work runs on a background thread, so SaveBatch returns at once and 결과알림
            ' is called from that thread.
            Dim t As New Threading.Thread(Sub()
                                               Try
                                                   ' 검증(덮어쓰기 미리보기): 저장 前 현재 서버값을 읽어 실제로 바뀌는 키만 모은다.
                                                   Dim prev As Dictionary(Of String, String) = EduApiClient.GradeSettingLoad(시도(), 학교(), AppSettings.gYear, grade)
                                                   Dim 바뀐목록 As New List(Of String)
                                                   Dim 저장된 As New Dictionary(Of String, String)
                                                   Dim ok As Integer = 0, ng As Integer = 0
                                                   For Each kv In 변경
                                                       ' A key counts as changed only when the server
                                                       ' already held a different non-empty value. For
                                                       ' example, prev "1" and new "0" is listed. A key
                                                       ' with no previous value is saved but not announced.
                                                       Dim 바뀜 As Boolean = prev IsNot Nothing AndAlso prev.ContainsKey(kv.Key) _
                                                          AndAlso prev(kv.Key) <> "" AndAlso prev(kv.Key) <> kv.Value
                                                       ' Each key is upserted by its own request. A Nothing
                                                       ' or False result counts as a failure and leaves
                                                       ' that key out of 저장된 and 바뀐목록.
                                                       Dim r = EduApiClient.GradeSettingSave(시도(), 학교(), AppSettings.gYear, grade, kv.Key, kv.Value, 저장한이())
                                                       If r IsNot Nothing AndAlso r.Value Then
                                                           ok += 1
                                                           저장된(kv.Key) = kv.Value
                                                           If 바뀜 Then 바뀐목록.Add(String.Format("{0}: {1}", 키이름(kv.Key), 값이름(kv.Key, kv.Value)))
                                                       Else
                                                           ng += 1
                                                       End If
                                                   Next
                                                   If 결과알림 IsNot Nothing Then
                                                       ' Exceptions from the caller's callback are
                                                       ' swallowed, so the cache update and notice below
                                                       ' still run.
                                                       Try : 결과알림.Invoke(ok, ng) : Catch : End Try
                                                   End If
                                                   ' 저장된 값을 캐시에 반영 → 같은 학년 재진입 시 API 안 치고 캐시로.
                                                   Try
                                                       ' Copies the current cache reference, builds a new
                                                       ' dictionary with the saved keys applied, then swaps
                                                       ' it in. Readers never see a half-updated
                                                       ' dictionary, and no cache is created if none exists
                                                       ' for this grade.
                                                       Dim 현캐시 As Dictionary(Of String, String) = _캐시
                                                       If 현캐시 IsNot Nothing AndAlso _캐시학년 = grade Then
                                                           Dim 새캐시 As New Dictionary(Of String, String)(현캐시)
                                                           For Each kv In 저장된 : 새캐시(kv.Key) = kv.Value : Next
                                                           _캐시 = 새캐시
                                                       End If
                                                   Catch : End Try
                                                   ' 변경되는 항목이 있으면 학교톡으로 공지.
                                                   If 바뀐목록.Count > 0 Then
                                                       ' Lists every changed key as "label: value", joined
                                                       ' with " · ", in one chat message for the whole
                                                       ' batch.
                                                       Dim body As String = String.Format("[시간배당 기본설정] {0}학년 설정이 바뀌었습니다 — ", grade) & String.Join(" · ", 바뀐목록) & vbCrLf & "같은 학년은 연간시간표·기본시간표를 열 때 맞춤 안내가 나옵니다."
                                                       ChatWebApi.Send("school", body, 0, "", "", 0, "", "")
                                                   End If
                                               Catch
                                               End Try
                                           End Sub)
            t.IsBackground = True : t.Start()
        Catch
        End Try
    End Sub

    Private Function 시도() As String
        Return AppSettings.gCity
    End Function
    ''' <summary>
    ''' A Nothing school name becomes just "초등학교"; "가나" becomes "가나초등학교", and a name already ending
    ''' in the suffix is kept.
    ''' </summary>
    Private Function 학교() As String
        Dim s As String = If(AppSettings.gSchool, "")
        Return If(s.EndsWith("초등학교"), s, s & "초등학교")
    End Function
    ''' <summary>이 설정을 저장한 사람 표시용 — "성명(이메일아이디)".
    ''' 아이디를 못 읽으면 성명, 성명이 비면 아이디만.</summary>
    Public Function 저장한이() As String
        ' With name "홍" and id "abc" the result is "홍(abc)". If the id lookup throws or is empty,
        ' only the name is returned.
        Dim 성명 As String = (If(AppSettings.gTeacher, "")).Trim()
        Dim 아이디 As String = ""
        Try : 아이디 = (If(AppSettings.MyId(), "")).Trim() : Catch : End Try
        If 아이디 = "" Then Return 성명
        If 성명 = "" Then Return 아이디
        Return 성명 & "(" & 아이디 & ")"
    End Function

    ' =========================================================
    '  쓰기(수동) — 담임이 그 자리에서 설정하는 단건: 사유 묻지 않고 그냥 저장
    ' =========================================================
    Public Sub Push(ByVal key As String, ByVal grade As Integer, ByVal val As String, Optional ByVal 알림 As Boolean = False)
        ' Copies the parameters into locals that the thread lambda captures.
        Dim _key As String = key, _grade As Integer = grade, _val As String = val, _알림 As Boolean = 알림
        Try
            If Not EduApiClient.UseServerApi() Then Return
            If _grade < 1 OrElse _grade > 6 Then Return
            ' Unlike SaveBatch, this requires a non-empty city and school name before anything is
            ' sent.
            If 시도() = "" OrElse If(AppSettings.gSchool, "") = "" Then Return
            Dim t As New Threading.Thread(Sub()
                                               Try
                                                   ' 검증(덮어쓰기 미리보기): 저장 前 현재 서버값을 읽어 실제로 바뀌는지 판단 → 바뀔 때만 학교톡.
                                                   Dim 바뀜 As Boolean = False
                                                   ' The previous server value is fetched only when a
                                                   ' notice was requested, so a silent Push costs one
                                                   ' request.
                                                   If _알림 Then
                                                       Try
                                                           Dim prev As Dictionary(Of String, String) = EduApiClient.GradeSettingLoad(시도(), 학교(), AppSettings.gYear, _grade)
                                                           바뀜 = prev IsNot Nothing AndAlso prev.ContainsKey(_key) _
                                                                  AndAlso prev(_key) <> "" AndAlso prev(_key) <> _val
                                                       Catch
                                                       End Try
                                                   End If
                                                   ' The notice below is sent only when 알림 was set, the
                                                   ' old non-empty value differed, and the save
                                                   ' returned True.
                                                   Dim r = EduApiClient.GradeSettingSave(시도(), 학교(), AppSettings.gYear, _grade, _key, _val, 저장한이())
                                                   ' 실제로 바뀌었을 때만 학교톡(설정하려 했는데 값이 그대로면 조용히).
                                                   If _알림 AndAlso 바뀜 AndAlso r IsNot Nothing AndAlso r.Value Then 학교방알림(_key, _grade, _val)
                                               Catch
                                               End Try
                                           End Sub)
            t.IsBackground = True : t.Start()
        Catch
        End Try
    End Sub

    ' ── 학교방 톡(교무실) — 저장 시 같은 학년 전체에게 안내 ──
    Private Sub 학교방알림(ByVal key As String, ByVal grade As Integer, ByVal val As String)
        Try
            ' Any key other than KEY_창체 is labeled as 통합교과, so this expects only the two split
            ' keys.
            Dim kn As String = If(key = KEY_창체, "창체", "통합교과(바슬즐)")
            Dim vn As String = If(key = KEY_창체, If(val = "1", "분리(자·동·진)", "통합(창)"), If(val = "1", "분리(바·슬·즐)", "통합(통)"))
            Dim body As String = String.Format("[시간배당 기본설정] {0}학년 {1} 설정이 바뀌었습니다 → {2}", grade, kn, vn) & vbCrLf & "같은 학년은 연간시간표·기본시간표를 열 때 맞춤 안내가 나옵니다."
            ChatWebApi.Send("school", body, 0, "", "", 0, "", "")
        Catch
        End Try
    End Sub

    ' =========================================================
    '  검사(비차단) — 어느 화면을 검증하든 차단 없이 크로스체크
    '     → 약속과 다르면 물어서 맞춤(예=맞춤, 아니오=무시). 담임이 아니면 조용.
    '     맞춘 키 목록을 onChanged 로 UI 스레드에서 돌려준다.
    '     Nothing Safe.
    ' =========================================================
    Public Sub CheckAsync(ByVal ownerForm As System.Windows.Forms.Form, Optional ByVal onChanged As Action(Of List(Of String)) = Nothing)
        ' Copies the form and callback into locals captured by the thread and UI lambdas.
        Dim _form As Form = ownerForm, _ok As Action(Of List(Of String)) = onChanged
        Try
            If Not EduApiClient.UseServerApi() Then Return
            Dim g As Integer = AppSettings.gHaknyun
            If g < 1 OrElse g > 6 Then Return
            ' 담임 본인이 설정하는 거라 담임 본인 학년만 검사(동선생님은 건드리지 않음).
            If AppSettings.gTeacherType <> "담임" Then Return
            Dim t As New Threading.Thread(Sub()
                                              Try
                                                  ' The load runs off the UI thread. A Nothing result
                                                  ' ends the check silently, and a successful load
                                                  ' also fills the cache.
                                                  Dim d As Dictionary(Of String, String) = EduApiClient.GradeSettingLoad(시도(), 학교(), AppSettings.gYear, g)
                                                  If d Is Nothing Then Return
                                                  ' 검사한 학년 값을 캐시에 채워 둔다 → 같은 학년에서는 다시 API 안 침.
                                                  캐시올리기(d, g)
                                                  ' '내 DB값 ≠ 대표값' 자동 교정 금지(단일설정이라 합의 깨서는 안 됨).
                                                  Dim target As New List(Of Tuple(Of String, String))
                                                  ' The 창체 flag is always compared. The 바슬즐 flag is
                                                  ' compared only for grades 1 and 2, matching the
                                                  ' lower-grade rule in 기본값.
                                                  target.Add(Tuple.Create(KEY_창체, If(AppSettings.gChangcheSplit, "1", "0")))
                                                  If g <= 2 Then
                                                      target.Add(Tuple.Create(KEY_바슬즐, If(AppSettings.gBaSeulJeulSplit, "1", "0")))
                                                  End If
                                                  Dim diff As New List(Of Tuple(Of String, String))
                                                  For Each tg In target
                                                      ' When the server has no value yet, the local one is
                                                      ' uploaded without a notice, since Push's 알림
                                                      ' defaults to False, and the user is not asked.
                                                      If Not d.ContainsKey(tg.Item1) OrElse d(tg.Item1) = "" Then
                                                          ' 서버에 이 학년 행이 아직 없는데 내 로컬엔 있음 → 하나 새로 올려준다.
                                                          Push(tg.Item1, g, tg.Item2)
                                                          Continue For
                                                      End If
                                                      If d(tg.Item1) = tg.Item2 Then Continue For
                                                      ' The server's value is kept in the list, because
                                                      ' that is what the user may choose to adopt.
                                                      diff.Add(Tuple.Create(tg.Item1, d(tg.Item1)))
                                                  Next
                                                  If diff.Count = 0 Then Return
                                                  ' 표시: 폼이 있으면 거기서 물어서 맞춘다(모달). 폼이 없으면 조용히 끝낸다.
                                                  If _form Is Nothing OrElse _form.IsDisposed Then Return
                                                  ' BeginInvoke moves the dialogs onto the UI thread.
                                                  ' Each difference is asked in order, and onChanged
                                                  ' receives only the keys the user accepted, or is
                                                  ' not called when none were.
                                                  _form.BeginInvoke(New Action(Sub()
                                                                                   Dim 고쳐진 As New List(Of String)
                                                                                   For Each df In diff
                                                                                       If 물어서맞추기(_form, g, df.Item1, df.Item2) Then 고쳐진.Add(df.Item1)
                                                                                   Next
                                                                                   If 고쳐진.Count > 0 AndAlso _ok IsNot Nothing Then _ok(고쳐진)
                                                                               End Sub))
                                              Catch
                                              End Try
                                          End Sub)
            t.IsBackground = True : t.Start()
        Catch
        End Try
    End Sub

    ''' <summary>약속과 다르면 물어서 맞춤. '예'면 내 로컬 맞춤, 맞춤 완료 시 True. 애매하면 절대 안 건드림(안전).</summary>
    Private Function 물어서맞추기(ByVal owner As System.Windows.Forms.IWin32Window, ByVal grade As Integer, ByVal key As String, ByVal server As String) As Boolean
        Try
            Dim kname As String = If(key = KEY_창체, "창체", "통합교과(바슬즐)")
            Dim sval As String = If(key = KEY_창체, If(server = "1", "분리(자·동·진)", "통합(창)"), If(server = "1", "분리(바·슬·즐)", "통합(통)"))
            Dim r As DialogResult = EduMsg.Show(owner, "동학년 약속(" & kname & " " & sval & ")과 내 설정이 다릅니다. 약속에 맞출까요?", "시간배당 기본설정", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            ' Any answer other than Yes returns False and changes nothing locally.
            If r <> DialogResult.Yes Then Return False
            Dim 값 As Boolean = (server = "1")
            If key = KEY_창체 Then
                ' The 창체 choice is stored through Save창체분리 for this grade, with the two flags
                ' passed as False.
                DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Save창체분리(grade, 값, False, False)
            Else
                ' Writes both the year-plus-grade key and the year-only key, then updates the
                ' in-memory flag, so the next CheckAsync compares against the adopted value.
                DevExpress.WindowsMailClient.Win.Data.EasyEduDb.SetSetting("바슬즐분리_" & AppSettings.gYear & "_" & grade, server)
                DevExpress.WindowsMailClient.Win.Data.EasyEduDb.SetSetting("바슬즐분리_" & AppSettings.gYear, server)
                AppSettings.gBaSeulJeulSplit = 값
            End If
            Return True
        Catch
            ' Any failure returns False, so the key is not reported back to onChanged.
            Return False
        End Try
    End Function

End Module

End Namespace
