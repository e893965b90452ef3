Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class ChatForm
    Inherits EduStdForm

    Public Event MemberPopupClosed As EventHandler

    ''' <summary>
    ''' Holds the Name of the last form that ApplyEduFrame drew a border on, and stays empty until
    ''' the first such paint.
    ''' </summary>
    Private _prevEdFrame As String = ""
    ''' <summary>대화상자 테두리를 그린 창 이름을 기억할지(겹친 대화상자에서 마지막 창만 테두리).</summary>
    Private Const COH_BORDER As Boolean = True

#Region "보안 안내·신고"
    Private Sub ShowSecurityInfo(owner As IWin32Window)
        ' The server address is resolved again each time the notice opens, so the text follows the
        ' current transport setting.
        EduMsg.Show(owner, "• 채팅 글과 첨부파일은 학교 서버(" & ChatTransportFactory.ResolveServerUrl() & ")를 거쳐 저장됩니다." & vbCrLf &
                    "• 우리학교 방·교내 1:1·그룹은 같은 학교 사용자만 봅니다." & vbCrLf &
                    "• 전국 방에서는 학교 이름을 가린 표시만 보입니다." & vbCrLf &
                    "• 모든 글은 작성 1년 후 자동 삭제되며, 환경설정에서 내 글을 한 번에 지울 수 있습니다.",
                    "🔒 채팅 보안 안내", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub ReportMessage(m As ChatMsg)
        ' A null message, or a blank or cancelled reason, stops here before anything is sent.
        If m Is Nothing Then Return
        Dim reason = ShowInputPrompt("신고 사유를 입력하세요.", "🚩 신고")
        If String.IsNullOrWhiteSpace(reason) Then Return
        Dim st As New ReportMessageState With {.MessageNum = m.Num, .ReportReason = reason, .Owner = Me}
        ' The report goes out on a thread-pool task so the UI does not wait; the state object
        ' carries the message number, the reason and this form as owner.
        Task.Run(AddressOf st.SubmitReport)
    End Sub

    ''' <summary>본사 신고함: 신고 카드(글 삭제/무시), 처리하면 목록과 배지를 새로.</summary>
    Private Sub ShowReportInbox()
        ' The theme colors and the stored password are read once, when the inbox opens; a later
        ' theme change does not recolor an inbox that is already open.
        Dim st As New ReportInboxState(Nothing) With {.Owner = Me, .IsDarkTheme = chatDark, .ListKey = LoadReportPw(),
            .TextColor = If(chatDark, Color.FromArgb(210, 218, 230), Color.FromArgb(60, 68, 80)),
            .CardColor = If(chatDark, Color.FromArgb(48, 56, 76), Color.FromArgb(244, 247, 251))}
        st.PreviewForm = New Form With {.FormBorderStyle = FormBorderStyle.None, .Size = New Size(600, 560), .StartPosition = FormStartPosition.CenterParent,
                                        .KeyPreview = True, .ShowInTaskbar = False, .BackColor = If(chatDark, Color.FromArgb(40, 48, 66), Color.White)}
        st.ReportList = New FlowLayoutPanel With {.Location = New Point(20, 56), .Size = New Size(560, 440), .AutoScroll = True,
                                                  .FlowDirection = FlowDirection.TopDown, .WrapContents = False}
        ' After a report is handled, the cards are reloaded and the badge count is polled again
        ' from the server, which keeps the list and the badge in step.
        st.OnChanged = Sub()
                           st.LoadReportCards()
                           PollReportCountAsync()
                       End Sub
        Dim closeBtn As New Button With {.Text = "닫기", .Size = New Size(100, 34), .Location = New Point(480, 510)}
        AddHandler closeBtn.Click, AddressOf st.OnCloseRequested
        AddHandler st.PreviewForm.Paint, AddressOf st.PaintBorder
        AddHandler st.PreviewForm.KeyDown, AddressOf st.HandleKeyDown
        st.PreviewForm.Controls.Add(New Label With {.Text = "🚩 신고함", .Location = New Point(20, 16), .AutoSize = True, .Font = New Font("맑은 고딕", 13.0F, FontStyle.Bold),
                                                    .ForeColor = st.TextColor, .BackColor = Color.Transparent})
        st.PreviewForm.Controls.Add(st.ReportList)
        st.PreviewForm.Controls.Add(closeBtn)
        ' The cards are filled before ShowDialog, which blocks until the inbox closes.
        st.LoadReportCards()
        st.PreviewForm.ShowDialog(Me)
    End Sub

    Private Sub SetReportBadge(count As Integer)
        ' Negative counts clamp to 0. At 0 the label shows only the gear, and a count of 3 gives
        ' "⚙ 3".
        _reportCount = Math.Max(0, count)
        If lblSettings IsNot Nothing Then lblSettings.Text = "⚙" & If(_reportCount > 0, " " & _reportCount, "")
    End Sub

    Private Sub PollReportCountAsync()
        ' The password is read on the UI thread before the task starts, and the task reaches the
        ' controls only through BeginInvoke.
        Dim pw = LoadReportPw()
        Task.Run(Sub()
                     Dim lst = ServerApiClient.ReportsApi(pw)
                     ' A null list leaves the badge as it was, and any exception from BeginInvoke
                     ' (for example, once the form's handle is gone) is swallowed.
                     If lst Is Nothing Then Return
                     Try : BeginInvoke(New UiCallback(Sub() SetReportBadge(lst.Count))) : Catch : End Try
                 End Sub)
    End Sub
#End Region

#Region "건의 상태·비밀번호"
    ''' <summary>본사 관리자 비밀번호(이 PC 사용자만 풀 수 있게 DPAPI 로 저장).</summary>
    Private Function LoadReportPw() As String
        Try
            ' A missing key gives Nothing through ?. and so returns "". Bad Base64, or data that
            ' this Windows user cannot unprotect, also lands in Catch and returns "", just like
            ' having no password.
            Using k = Registry.CurrentUser.OpenSubKey(REG_CHAT)
                Dim v = TryCast(k?.GetValue("ReportPw"), String)
                If String.IsNullOrEmpty(v) Then Return ""
                Return System.Text.Encoding.UTF8.GetString(ProtectedData.Unprotect(Convert.FromBase64String(v), Nothing, DataProtectionScope.CurrentUser))
            End Using
        Catch
            Return ""
        End Try
    End Function

    Private Sub SaveReportPw(pw As String)
        Try
            Using k = Registry.CurrentUser.CreateSubKey(REG_CHAT)
                ' A null password is stored as the protected form of an empty string, and write
                ' failures are ignored.
                k.SetValue("ReportPw", Convert.ToBase64String(ProtectedData.Protect(System.Text.Encoding.UTF8.GetBytes(If(pw, "")), Nothing, DataProtectionScope.CurrentUser)), RegistryValueKind.String)
            End Using
        Catch
        End Try
    End Sub

    Private Function LoadAutoAnswerOn() As Boolean
        Return GetChatPref("AutoAnswer", False)
    End Function

    Private Sub SaveAutoAnswerOn(isOn As Boolean)
        SetChatPref("AutoAnswer", isOn)
    End Sub

    ''' <summary>처리가 끝난 상태(반영·완료·확인완료).</summary>
    Private Function IsSuggestDone(st As String) As Boolean
        ' Only these three exact strings count as done; any other value, including empty, is still
        ' open.
        Return st = "반영" OrElse st = "완료" OrElse st = "확인완료"
    End Function

    ''' <summary>상태 표시 글: 확인완료는 오류 갈래면 "이상없음".</summary>
    Private Function SuggestStatusText(st As String, tp As String) As String
        ' An empty status reads as 접수. For example, ("확인완료", "오류") gives "이상없음", while ("확인완료",
        ' "기능개선") stays "확인완료".
        Dim s = If(String.IsNullOrEmpty(st), "접수", st)
        If s = "확인완료" Then Return If(tp = "오류", "이상없음", "확인완료")
        Return s
    End Function

    Private Function SuggestNoteFor(num As Integer) As String
        ' The note dictionary is read under suggestStatusLock, and a number with no entry gives
        ' "".
        SyncLock suggestStatusLock
            Dim n As String = Nothing
            Return If(suggestNote.TryGetValue(num, n), n, "")
        End SyncLock
    End Function

    ''' <summary>카드의 처리 계획 칸: note 의 [계획] 부분, 없으면 상태에 맞는 안내.</summary>
    Private Function SuggestPlanText(m As ChatMsg, st As String, note As String) As String
        Dim n = If(note, "")
        ' The plan runs from just after the [계획] tag to the next '[' or the end. For example,
        ' "[계획] 다음 주 반영 [답변] …" gives "다음 주 반영". An empty section falls through to the
        ' status-based text.
        Dim i = n.IndexOf("[계획]")
        If i >= 0 Then
            Dim body = n.Substring(i + "[계획]".Length)
            Dim j = body.IndexOf("["c)
            If j >= 0 Then body = body.Substring(0, j)
            If body.Trim() <> "" Then Return body.Trim()
        End If
        If IsSuggestDone(st) Then Return "처리 끝 (" & SuggestStatusText(st, ParseSuggestType(n)) & ")"
        Return If(String.IsNullOrEmpty(st) OrElse st = "접수", "아직 검토 전입니다.", "검토 중: " & st)
    End Function

    Private Function TrySetSuggestStatus(num As Long, status As String, pw As String) As Boolean
        ' The cached note is passed on, so only the status changes on the server.
        Return TrySetSuggestStatusWithNote(num, status, SuggestNoteFor(CInt(num)), pw)
    End Function

    Private Function TrySetSuggestStatusWithNote(num As Long, status As String, note As String, pw As String) As Boolean
        Try
            ' Null note and password become empty strings, and an exception is reported as False,
            ' the same as a refused update.
            Return ServerApiClient.SetSuggestStatus(num, "suggest", status, If(note, ""), ChatWebApi.MySchoolName(), AppSettings.gYear, If(pw, ""))
        Catch
            Return False
        End Try
    End Function

    Private Sub LoadSuggestStatus()
        LoadSuggestStatusAsync()
    End Sub

    Private Sub SetComplaintStatus(st As String)
        ChangeSuggestStatus(st)
    End Sub

    Private Function StripAnswer(content As String) As String
        Dim s = If(content, "")
        ' Only a leading ANSWER_TAG is removed, and null content gives "".
        If s.StartsWith(ANSWER_TAG) Then s = s.Substring(ANSWER_TAG.Length)
        Return s.Trim()
    End Function
#End Region

#Region "작은 도우미"
    ''' <summary>올린 파일을 글로 남기고 곧바로 새 글을 받는다.</summary>
    Private Sub SendFile(room As String, fileId As Long, fileName As String)
        ' The department is looked up on the UI thread before the task starts.
        Dim dept = DeptOfRoom(room)
        Task.Run(Sub()
                     Dim num = ChatWebApi.SendUploaded(room, fileId, fileName, dept)
                     Try
                         BeginInvoke(New UiCallback(Sub()
                                                        ' A positive number means the file post was stored,
                                                        ' which triggers a refresh; otherwise the notice
                                                        ' shows ChatWebApi.LastError.
                                                        If num > 0 Then BgRefresh() Else ShowNotice("파일 글을 남기지 못했습니다. " & ChatWebApi.LastError)
                                                    End Sub))
                     Catch
                     End Try
                 End Sub)
    End Sub

    ''' <summary>비율을 지켜 w×h 안에 맞춘 새 그림.</summary>
    Private Function ScaleImage(src As Image, w As Integer, h As Integer) As Image
        ' The smaller ratio makes both sides fit. For 800×400 into 168×120, the ratios are 0.21
        ' and 0.3, so r is 0.21, which gives 168×84.
        Dim r = Math.Min(w / CDbl(src.Width), h / CDbl(src.Height))
        ' Math.Max keeps each side at least 1 pixel even for extreme aspect ratios.
        Dim nw = Math.Max(1, CInt(src.Width * r)), nh = Math.Max(1, CInt(src.Height * r))
        Dim bmp As New Bitmap(nw, nh)
        Using g = Graphics.FromImage(bmp)
            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            g.DrawImage(src, 0, 0, nw, nh)
        End Using
        ' The caller owns the new bitmap; src is left as it is.
        Return bmp
    End Function

    Private Sub SetBadgeRegion(c As Control)
        ' Zero-sized controls are skipped. A radius of half the height gives a pill shape, so a
        ' height of 20 uses a radius of 10.
        If c.Width <= 0 OrElse c.Height <= 0 Then Return
        c.Region = New Region(RoundedPath(New Rectangle(0, 0, c.Width, c.Height), c.Height \ 2))
    End Sub

    ''' <summary>초대 뒤: 그 방의 멤버 캐시를 지우고, 지금 방이면 머리글을 새로.</summary>
    Private Sub RequestMembers(groupish As Boolean, room As String)
        ' Dropping the cached names and pairs makes the next lookup fetch fresh membership; the
        ' count cache is cleared only when it exists.
        grpMemberNamesCache.Remove(room)
        grpMemberPairsCache.Remove(room)
        If groupMemCountCache IsNot Nothing Then groupMemCountCache.Remove(room)
        ' Only the room on screen gets its header rebuilt, while the DM list is refreshed every
        ' time.
        If groupish AndAlso room = currentRoom Then ApplyRoomHeader(room)
        RefreshDmList()
    End Sub

    ''' <summary>투표 글: 표시줄, 질문, 선택지 한 줄씩(ParsePoll 이 읽는 모양).</summary>
    Private Function JsonSerializeToString(question As String, options As List(Of String), named As Boolean) As String
        ' For example, named, "점심?" and ["밥", "면"] give five LF-separated lines: the prefix,
        ' "named", the question and one line per option.
        Return POLL_PREFIX & vbLf & If(named, "named", "anon") & vbLf & question & vbLf & String.Join(vbLf, options)
    End Function

    ''' <summary>알림 글.</summary>
    Private Function JsonSerializeToString(text As String) As String
        Return ALERT_PREFIX & vbLf & text
    End Function

    ''' <summary>테두리 없는 대화상자의 둥근 테두리.</summary>
    Private Sub ApplyEduFrame(f As Form, e As PaintEventArgs, dark As Boolean)
        ' The path uses Width-1 and Height-1 so the right and bottom strokes fall inside the form.
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Using p As New Pen(If(dark, Color.FromArgb(70, 82, 106), Color.FromArgb(200, 208, 220)))
            e.Graphics.DrawPath(p, RoundedPath(New Rectangle(0, 0, f.Width - 1, f.Height - 1), 14))
        End Using
        ' The form's Name is recorded after each draw, so _prevEdFrame always names the last
        ' framed dialog.
        _prevEdFrame = f.Name
    End Sub
#End Region

End Class
End Namespace
