' Guards writes to shared school data. The role checks read flags from AppSettings and, when a
' check fails, show an explanatory message and return False. VerifyMyPassword and
' RegisterMyPassword take the logged-in ID from MyClassId and reach EzAccountClient through
' WebPassExists and WebPassCheckNoMaster. WebPassLockedIds queries many IDs in parallel to find
' those that already have a password. A second module posts an unregistered-usage report at most
' once per PC per day and records the sent date under the current user's registry key.
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Services
    ''' <summary>
    ''' 학교 공유 데이터 쓰기 안전장치.
    ''' ① [교무/연구] 저장은 교무·연구 담당만(AppSettings.Is교무연구)
    ''' ② [전담교사] 저장은 전담 본인 또는 교무·연구 담당만
    ''' ③ 실시간 적용 직전 본인(학반아이디=MyClassId) 비밀번호 확인, 비밀번호 등록
    ''' </summary>
    Public Module ShareGuard

        ''' <summary>로그인 신분의 MyClassId (= 학반아이디).</summary>
        Public Function MyClassId() As String
            Return SchoolShareState.MyOwnerId()
        End Function

        ''' <summary>① [교무/연구] 는 교무·연구 담당만. 아니면 안내 후 False.</summary>
        Public Function 교무연구만(reason As String) As Boolean
            ' Any exception from the role lookup is swallowed and counts as not authorised, so
            ' control falls through to the message and False instead of propagating.
            Try
                If AppSettings.Is교무연구() Then Return True
            Catch
            End Try
            ' A failure while showing the message is also swallowed, and the caller still gets
            ' False.
            Try
                EduMsg.Show(reason & "은(는) 교무·연구 담당 선생님만 할 수 있습니다." & vbCrLf &
                            "담당 선생님이시면 시작 화면 [등록](사용자 등록)에서 「교무·연구 담당」에 체크해 주세요.",
                            "교무·연구 담당 확인", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Catch
            End Try
            Return False
        End Function

        ''' <summary>② [전담교사] 저장: 전담 본인(전담으로 로그인) 또는 교무·연구 담당이면 통과.
        ''' 둘 다 아니면 안내 후 False.</summary>
        Public Function 전담본인또는교무연구(reason As String) As Boolean
            Try
                ' OrElse short-circuits: when Is전담 is True, Is교무연구 is not called, and if Is전담
                ' throws, the catch sends control straight to the refusal message.
                If AppSettings.Is전담() OrElse AppSettings.Is교무연구() Then Return True
            Catch
            End Try
            Try
                EduMsg.Show(reason & "은(는) 전담 선생님 본인(전담으로 로그인) 또는 교무·연구 담당 선생님만 할 수 있습니다." & vbCrLf &
                            "교무·연구 담당이시면 시작 화면 [등록](사용자 등록)에서 「교무·연구 담당」에 체크해 주세요.",
                            "저장 권한 확인", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Catch
            End Try
            Return False
        End Function

        ''' <summary>③: 실시간 적용 직전, 본인(학반아이디) 비밀번호 확인(본인확인폼), 맞으면 True.
        ''' 비밀번호가 등록되어 있지 않으면 확인 없이 True. 인터넷 끊김/비번 불일치는 알려준다.</summary>
        Public Function VerifyMyPassword(reason As String) As Boolean
            Dim id As String = MyClassId()
            ' An empty ID leaves nothing to verify against, so the apply is refused outright
            ' rather than skipped past.
            If id = "" Then
                EduMsg.Show("로그인 신분을 확인할 수 없어 실시간 적용을 할 수 없습니다.", "실시간 적용", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            Dim st As Integer = WebPassExists(id)  ' 1=있음, 0=없음, -1=네트워크
            ' A network failure blocks the apply instead of being treated like st = 0, so an
            ' unreachable server never lets the check pass.
            If st < 0 Then
                EduMsg.Show("인터넷이 연결되지 않았습니다 — 잠시 뒤 다시 해 주세요.", "실시간 적용", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            ' Only a confirmed 0 passes without a prompt; for example, st = 1 goes on to the
            ' dialog below.
            If st = 0 Then Return True
            Using f As New Win.Forms.본인확인폼(reason)
                ' Cancelling or closing the dialog returns False with no message.
                If f.ShowDialog() <> DialogResult.OK Then Return False
                Dim pw As String = f.비번
                ' Blank input is rejected silently. Otherwise the trimmed text is what gets
                ' verified, so leading and trailing spaces are ignored.
                If pw Is Nothing OrElse pw.Trim() = "" Then Return False
                ' Verify is not wrapped in Try, so an exception from it reaches the caller, while
                ' Using still disposes the form.
                If Not WebPassCheckNoMaster(id, pw.Trim()) Then
                    EduMsg.Show("비밀번호가 맞지 않습니다. 실시간 적용을 취소합니다.", "실시간 적용", _
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If
            End Using
            Return True
        End Function

        ''' <summary>비밀번호 등록(EzAccountClient.Make). True=완료.</summary>
        Public Function RegisterMyPassword() As Boolean
            Dim id As String = MyClassId()
            ' Returns with no message here, unlike VerifyMyPassword.
            If id = "" Then Return False
            Try
                ' 비번묻기 returns an empty string on cancel, so cancelling and entering nothing both
                ' end registration at the first empty answer.
                Dim p1 As String = 비번묻기("새 로그인 비밀번호를 정하세요.")
                If p1 = "" Then Return False
                Dim p2 As String = 비번묻기("한 번 더 넣어 주세요.")
                If p2 = "" Then Return False
                ' Both values were trimmed in 비번묻기, so for example 'abc ' and 'abc' count as
                ' equal.
                If p1 <> p2 Then
                    EduMsg.Show("두 번 넣은 비밀번호가 서로 다릅니다.", "비밀번호 등록", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If
                If Not EzAccountClient.Make(id, p1) Then
                    EduMsg.Show("등록하지 못했습니다. 인터넷을 확인해 주세요.", "비밀번호 등록", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If
            Catch ex As Exception
                EduMsg.Show("비밀번호 등록 오류: " & ex.Message, "비밀번호 등록", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End Try
            ' Success is confirmed by a fresh Exists query rather than by Make alone; a network
            ' failure here (-1) yields False even after Make reported success.
            Return WebPassExists(id) > 0
        End Function

        ''' <summary>
        ''' Builds a modal prompt in code. AcceptButton and CancelButton map Enter and Esc to the
        ''' two buttons, MaxLength caps input at 20 characters, and the result is the trimmed text
        ''' on OK or an empty string otherwise.
        ''' </summary>
        Private Function 비번묻기(안내 As String) As String
            Using f As New Form()
                f.Text = "로그인 비밀번호"
                f.FormBorderStyle = FormBorderStyle.FixedDialog
                f.StartPosition = FormStartPosition.CenterScreen
                f.MinimizeBox = False
                f.MaximizeBox = False
                f.ClientSize = New Size(360, 150)
                f.Font = New Font("맑은 고딕", 10)
                Dim lb As New Label() With {.Text = 안내, .Location = New Point(20, 20), .AutoSize = True}
                Dim tb As New TextBox() With {.Location = New Point(20, 55), .Width = 320, .UseSystemPasswordChar = True, .MaxLength = 20}
                Dim bOk As New Button() With {.Text = "확 인", .DialogResult = DialogResult.OK, .Location = New Point(150, 95), .Size = New Size(90, 34), .TextAlign = ContentAlignment.MiddleCenter}
                Dim bCan As New Button() With {.Text = "취 소", .DialogResult = DialogResult.Cancel, .Location = New Point(250, 95), .Size = New Size(90, 34), .TextAlign = ContentAlignment.MiddleCenter}
                f.Controls.AddRange(New Control() {lb, tb, bOk, bCan})
                f.AcceptButton = bOk
                f.CancelButton = bCan
                Return If(f.ShowDialog() = DialogResult.OK, tb.Text.Trim(), "")
            End Using
        End Function

        ''' <summary>
        ''' 주어진 학반아이디 중 비밀번호가 등록된 아이디 목록.
        ''' </summary>
        Public Function WebPassLockedIds(아이디들 As IEnumerable(Of String)) As HashSet(Of String)
            ' The returned set may be empty but is never Nothing, on every path.
            Dim locked As New HashSet(Of String)()
            If 아이디들 Is Nothing Then Return locked

            ' 중복 제거
            Dim ids As New List(Of String)()
            ' Nothing entries become empty and are dropped, and duplicates after trimming are kept
            ' once; for example, {'a', ' a', Nothing} yields ['a'].
            For Each t In 아이디들
                Dim v As String = If(t, "").Trim
                If v <> "" AndAlso Not ids.Contains(v) Then ids.Add(v)
            Next
            If ids.Count = 0 Then Return locked

            ' 통합DB 서버(EzAccountClient.Exists)에 '비번 있음' 질의 — 있음(1)만 잠금.
            ' 네트워크/서버 오류 시 해당 아이디는 목록에 넣지 않는다.
            ' 아이디들을 병렬 질의(라운드트립을 겹침).
            Dim 잠금 As Object = New Object()
            ' If ForEach itself throws, the IDs added before the failure are still returned.
            Try
                ' HashSet is not thread-safe, so each Add is serialised through SyncLock on 잠금.
                ' Per-ID exceptions are caught inside the lambda, so one failure does not affect
                ' the other IDs.
                Parallel.ForEach(ids, Sub(id)
                                          Try
                                              If EzAccountClient.Exists(id) = 1 Then
                                                  SyncLock 잠금
                                                      locked.Add(id)
                                                  End SyncLock
                                              End If
                                          Catch
                                          End Try
                                      End Sub)
            Catch
            End Try
            Return locked
        End Function

        ''' <summary>
        ''' 구 웹 서버의 N_PASS_NEW 조회로 잠금 아이디를 구하는 방식.
        ''' </summary>
        Private Function WebPassLockedIds_구서버() As HashSet(Of String)
            ' Returns Nothing rather than an empty set when setup or the query fails, which keeps
            ' failure apart from an empty result.
            Try
                웹전역주입()
                Dim dbc As New Class_Data()
                ' Single quotes in each value are doubled before the value is embedded. The school
                ' value is the short name from 학교약칭 with '초등학교' appended again.
                Dim strsql As String = $"Select KID From N_PASS_NEW " &
                                       $"Where KSIDO = '{Replace(Module_App.시도명, "'", "''")}' and KSCHOOL = '{Replace(Module_App.학교명, "'", "''")}초등학교' And KYEAR = '{Replace(Module_App.적용년도, "'", "''")}' And KPASS <> '" & "'"
                If Not dbc.ExecuteRead(strsql) Then
                    dbc.Close() : Return Nothing
                End If
                Dim locked As New HashSet(Of String)()
                While dbc.ReadNext
                    Dim item As String = If(dbc.Read(0), "").ToString.Trim
                    If item <> "" Then locked.Add(item)
                End While
                dbc.Close()
                Return locked
            Catch
                Return Nothing
            End Try
        End Function
        ''' <summary>
        ''' Must run before the query in WebPassLockedIds_구서버 is built, because that SQL reads
        ''' Module_App.시도명, 학교명 and 적용년도, which this fills from AppSettings after Module_App.Init.
        ''' </summary>
        Private Sub 웹전역주입()
            Module_App.Init()
            ' 전역이 비어 있으므로 설정에서 채움
            Module_App.시도명 = AppSettings.gCity
            Module_App.학교명 = 학교약칭()      ' 설정의 gSchool 에서 '초등학교' 를 뗀 약칭
            Module_App.적용년도 = AppSettings.gYear
            Module_App.Dburl = "http://accounts.example/"
        End Sub
        ''' <summary>'○○초등학교' → '○○'.</summary>
        Private Function 학교약칭() As String
            Dim s As String = If(AppSettings.gSchool, "")
            ' The suffix is four characters long, so 'ABC초등학교' becomes 'ABC'. Names without the
            ' suffix come back unchanged, and Nothing becomes an empty string.
            If s.EndsWith("초등학교") Then s = s.Substring(0, s.Length - 4)
            Return s
        End Function
        ''' <summary>WebPassExists — 통합DB 서버(EzAccountClient)로 비밀번호 존재 확인.
        ''' 1=있음, 0=없음, -1=네트워크/서버 실패.</summary>
        Public Function WebPassExists(학반아이디 As String) As Integer
            Try
                ' Any exception collapses to -1, the same code as a network failure, so callers
                ' cannot tell the two apart.
                Return EzAccountClient.Exists(학반아이디)
            Catch
                Return -1
            End Try
        End Function
        ''' <summary>WebPassCheckNoMaster — 통합DB 서버(EzAccountClient)로 검증.</summary>
        Public Function WebPassCheckNoMaster(학반아이디 As String, 입력 As String) As Boolean
            ' Unlike WebPassExists, this does not catch exceptions; they propagate to the caller.
            Return EzAccountClient.Verify(학반아이디, 입력)
        End Function
    End Module

    ''' <summary>
    ''' 미등록 사용자의 사용 신고를 통계 서버(ez_usage_sync.php)로 하루 1회 보낸다.
    ''' </summary>
    Public Module UnregUsageReport
        ''' <summary>
        ''' Read once, when the module is first used; a configured UsageUrl takes precedence over
        ''' the built-in default.
        ''' </summary>
        Private ReadOnly SYNC_URL As String = ServerSettings.Value("UsageUrl", "http://usage.example/ez_usage_sync.php")
        Private Const SYNC_KEY As String = "YOUR_SYNC_KEY"

        Public Sub ReportIfUnregistered(Optional src As String = "종료")
            Try
                ' Registered users, and PCs without both a school and a city set, send nothing.
                If AppSettings.IsRegistered() Then Return
                Dim school As String = If(AppSettings.gSchool, "").Trim
                Dim city As String = If(AppSettings.gCity, "").Trim
                If school = "" OrElse city = "" Then Return

                ' PC당 하루 1회 — 보낸 PC 는 같은 날 재신고 안 함.
                Dim today As String = DateTime.Now.ToString("yyyy-MM-dd")
                ' The key is opened read-only; if it is missing, nothing has been sent yet and
                ' sending goes ahead.
                Using k = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(AppSettings.RegRoot)
                    If k IsNot Nothing AndAlso
                       Convert.ToString(k.GetValue("미등록신고날짜", "")) = today Then Return
                End Using

                ' Hand-built JSON array holding one row. String values pass through J for
                ' escaping, while today needs none because its format has only digits and hyphens.
                Dim rowsJson As String =
                    "[{""area"":""" & J(city) & """,""school"":""" & J(school) &
                    """,""last"":""" & today & """,""src"":""" & J(src) & """}]"
                Using http As New System.Net.Http.HttpClient()
                    ' A short timeout, because .Result blocks the calling thread; a timeout throws
                    ' and the outer Catch swallows it.
                    http.Timeout = TimeSpan.FromSeconds(5)
                    Dim f As New System.Net.Http.FormUrlEncodedContent(
                        New Dictionary(Of String, String) From {
                            {"key", SYNC_KEY}, {"year", AppSettings.gYear}, {"rows", rowsJson}})
                    Dim res = http.PostAsync(SYNC_URL, f).Result
                    ' The date is recorded only on a success status, so a failed attempt is
                    ' retried on a later call the same day.
                    If res.IsSuccessStatusCode Then
                        ' 보낸 날짜를 기억
                        Using k = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(AppSettings.RegRoot)
                            k.SetValue("미등록신고날짜", today)
                        End Using
                    End If
                End Using
            Catch
                ' 네트워크/레지스트리 실패는 조용히 넘어감
            End Try
        End Sub

        ''' <summary>
        ''' Backslashes are escaped before quotes so that the added backslashes are not doubled
        ''' again; for example, a"b becomes a\"b. Other characters, including control characters,
        ''' are left as they are.
        ''' </summary>
        Private Function J(s As String) As String
            Return s.Replace("\", "\\").Replace("""", "\""")
        End Function
    End Module
End Namespace
