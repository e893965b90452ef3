Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
''' <summary>
''' 《내 오류보고·제안》 — 내 설치앱이 보낸 건(메신저 경로 [suggest]/[작업:N] 등)을 조회해 보여준다.
''' 본문 첫머리 표식(오류/제안/질문/기능)으로 종류를 가르고, /status 로 상태(접수/검토중/완료) +
''' resultVer(어느 버전에서 고쳐졌는지)를 붙인다. 카드 클릭 시 답글 쓰레드 팝업.
''' </summary>
Public Class MyReportsForm
    Inherits EduXtraForm

    ''' <summary>조회된 내 보고 한 건.</summary>
    Public Class 내보고항목
        Public Num As Long            ' 이 요청 글의 번호(답변 연결에 사용)
        Public 시각 As String = ""
        Public 갈래 As String = ""    ' 오류/기능/질문/문의
        Public 본문 As String = ""    ' 머리말(표식/[작업] 줄) 뗀 본문
        Public 원문머리 As String = "" ' 원문에 있던 표식 줄
        Public 상태 As String = ""    ' 접수/검토중/완료 (status) — 비면 접수
        Public 결과버전 As String = ""  ' status resultVer (완료 시)
        Public 답변 As String = ""    ' 이지에듀가 단 답변 전문(없으면 빈칸)
        Public 마지막활동 As Long = 0 ' 마지막 활동 번호(답변 시) — 새소식 판정
        Public 파일글 As Boolean = False ' 사진·영상 첨부된 글 여부
        Public 첨부수 As Integer = 0  ' 추가 첨부 개수(묶음 시)
    End Class

    ' 답변으로 판정할 표식
    Private Const ANSWER_TAG As String = "🏢 이지에듀 답변"

    ' 읽지 않은 답변(새소식) 판정용 — 마지막으로 "본 것" 시그니처
    Private Const REG_SEEN As String = "Software\LanleNix\MyReportSeen"

    Private _대상키 As String = ""
    Private _대상이름 As String = ""

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>관리자 모드 — 학교 선생님(발신자키=대상키)이 보려던 화면을 그대로 본다.</summary>
    Public Sub New(대상키 As String, 대상이름 As String)
        InitializeComponent()
        ' A non-empty key switches loading to admin mode.
        _대상키 = If(대상키, "").Trim
        _대상이름 = If(대상이름, "").Trim
    End Sub

    Private Sub MyReportsForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If _대상키 <> "" Then
            Dim nm = If(_대상이름 = "", "보고자", _대상이름)
            Me.Text = nm & " 선생님이 보는 화면"
            Try
                lblTitle.Text = "👁 " & nm & " 선생님이 보는 화면 (그대로)"
            Catch
            End Try
        End If
        flowBody.Controls.Add(New Label() With {
                              .Text = "불러오는 중…", .AutoSize = True,
                              .Font = New Font("맑은 고딕", 11.0!),
                              .ForeColor = Color.FromArgb(120, 130, 145), .Margin = New Padding(4, 10, 0, 0)})
        ' 백그라운드에서 불러온 뒤 화면 반영
        System.Threading.Tasks.Task.Run(
            Sub()
                Dim 목록 = 내보고가져오기(100, _대상키)
                Try
                    ' BeginInvoke throws if the form was closed before loading finished. The
                    ' result is then dropped.
                    Me.BeginInvoke(New UiCallback(Sub() RenderItems(목록)))
                Catch
                End Try
            End Sub)
    End Sub

    ''' <summary>items 목록을 카드로 그린다. items Is Nothing = 불러오기 실패.</summary>
    Private Sub RenderItems(items As List(Of 내보고항목))
        flowBody.SuspendLayout()
        ' This also removes the loading label added in Load.
        flowBody.Controls.Clear()

        ' Nothing means the fetch or its processing failed, as opposed to an empty list.
        If items Is Nothing Then
            flowBody.Controls.Add(New Label() With {
                                  .Text = "목록을 불러오지 못했습니다. 인터넷 연결을 확인해 주세요.",
                                  .AutoSize = True, .Font = New Font("맑은 고딕", 11.0!),
                                  .ForeColor = Color.FromArgb(120, 130, 145), .Margin = New Padding(4, 10, 0, 0)})
            flowBody.ResumeLayout(True)
            Return
        End If
        If items.Count = 0 Then
            flowBody.Controls.Add(New Label() With {
                                  .Text = "아직 보낸 오류보고·제안이 없습니다.",
                                  .AutoSize = True, .Font = New Font("맑은 고딕", 11.0!),
                                  .ForeColor = Color.FromArgb(120, 130, 145), .Margin = New Padding(4, 10, 0, 0)})
            flowBody.ResumeLayout(True)
            Return
        End If

        ' The width is taken once. The dialog is fixed-size, so cards are not resized later.
        Dim w As Integer = flowBody.ClientSize.Width - 24
        For Each it In items
            flowBody.Controls.Add(카드만들기(it, w))
        Next
        새소식본것으로표시(items)
        flowBody.ResumeLayout(True)
    End Sub

    Private Function 카드만들기(it As 내보고항목, cw As Integer) As Control
        Dim 답있음 As Boolean = (it.답변 <> "")
        Dim p As New Panel With {
            .Size = New Size(cw, If(답있음, 108, 78)), .Margin = New Padding(0, 0, 0, 10),
            .BackColor = Color.FromArgb(247, 249, 252)}

        ' 갈래 칩(색: 오류 빨강 / 기능 주황 / 질문 파랑 / 문의 회색)
        Dim chipColor As Color
        Select Case it.갈래
            Case "오류" : chipColor = Color.FromArgb(220, 80, 80)
            Case "기능" : chipColor = Color.FromArgb(230, 140, 0)
            Case "질문" : chipColor = Color.FromArgb(41, 128, 185)
            Case Else : chipColor = Color.FromArgb(120, 130, 145)
        End Select
        p.Controls.Add(New Label() With {
                       .Text = it.갈래, .AutoSize = False, .Size = New Size(44, 22),
                       .Location = New Point(10, 10), .BackColor = chipColor, .ForeColor = Color.White,
                       .Font = New Font("맑은 고딕", 9.0!, FontStyle.Bold), .TextAlign = ContentAlignment.MiddleCenter})
        ' 상태 칩(서버 기준 — 접수(회색)/검토중(주황)/완료(녹색))
        Dim 표시상태 = If(it.상태 = "", "접수", it.상태)
        Dim 상태색 As Color
        Select Case 표시상태
            ' 반영 and 고침 are shown with the same green as 완료.
            Case "완료", "반영", "고침" : 상태색 = Color.FromArgb(20, 155, 100)
            Case "검토중" : 상태색 = Color.FromArgb(230, 140, 0)
            Case Else : 상태색 = Color.FromArgb(120, 130, 145)
        End Select
        p.Controls.Add(New Label() With {
                       .Text = 표시상태, .AutoSize = False, .Size = New Size(56, 22),
                       .Location = New Point(cw - 70, 10), .BackColor = 상태색, .ForeColor = Color.White,
                       .Font = New Font("맑은 고딕", 9.0!, FontStyle.Bold), .TextAlign = ContentAlignment.MiddleCenter})
        ' 본문 머리
        Dim head = it.본문.Replace(vbCrLf, " ").Replace(vbLf, " ")
        ' Line breaks are flattened and the text is cut at 46 characters so the head fits on one
        ' line.
        If head.Length > 46 Then head = head.Substring(0, 46) & "…"
        p.Controls.Add(New Label() With {
                       .Text = head, .AutoSize = False, .Location = New Point(64, 8),
                       .Size = New Size(cw - 150, 24), .Font = New Font("맑은 고딕", 10.5!),
                       .ForeColor = Color.FromArgb(40, 45, 55), .BackColor = Color.Transparent,
                       .TextAlign = ContentAlignment.MiddleLeft})
        ' 시각 + 완료면 버전 표기
        Dim meta = it.시각 & If(it.결과버전 <> "", "   ·   v" & it.결과버전 & "에서 고쳐졌어요 — 업데이트하면 반영됩니다", "")
        p.Controls.Add(New Label() With {
                       .Text = meta, .AutoSize = False, .Location = New Point(64, 38),
                       .Size = New Size(cw - 150, 22), .Font = New Font("맑은 고딕", 9.5!),
                       .ForeColor = If(it.결과버전 <> "", Color.FromArgb(20, 155, 100), Color.FromArgb(120, 130, 145)),
                       .BackColor = Color.Transparent, .TextAlign = ContentAlignment.MiddleLeft})
        ' 답변(있으면) — 답변 전문(길어도 카드를 늘려서 다 보여준다)
        If 답있음 Then
            Dim ansLine = "↳ 답변: " & it.답변.Replace(vbCrLf, " ").Replace(vbLf, " ").Trim()
            Dim ansF As New Font("맑은 고딕", 9.5!)
            ' The answer height is measured with word wrap at the label width, with a minimum of
            ' 34. For example, a measured 40 gives ansH 46 and a card height of 66 + 46 + 12 =
            ' 124.
            Dim nsz = System.Windows.Forms.TextRenderer.MeasureText(ansLine, ansF,
                                New Size(cw - 90, Integer.MaxValue), System.Windows.Forms.TextFormatFlags.WordBreak)
            Dim ansH = Math.Max(34, nsz.Height + 6)
            p.Controls.Add(New Label() With {
                           .Text = ansLine, .AutoSize = False, .Location = New Point(64, 66),
                           .Size = New Size(cw - 90, ansH), .Font = ansF,
                           .ForeColor = Color.FromArgb(41, 128, 185), .BackColor = Color.Transparent,
                           .TextAlign = ContentAlignment.TopLeft})
            p.Height = 66 + ansH + 12
        End If
        ' 카드 클릭 → 답글 쓰레드 팝업
        AddHandler p.Click, Sub() 상세보기(it)
        ' Child labels take their own clicks, so each one needs the handler too.
        For Each ch As Control In p.Controls
            AddHandler ch.Click, Sub() 상세보기(it)
        Next
        p.Cursor = Cursors.Hand
        Return p
    End Function

    Private Sub 상세보기(it As 내보고항목)
        Try
            Using dlg As New MyReportDetailForm(it)
                dlg.ShowDialog(Me)
                ' The list is reloaded only when the detail dialog reports a change.
                If dlg.Changed Then
                    ' 답글 보냈으면 목록 새로고침 — 백그라운드 호출후 화면 반영
                    System.Threading.Tasks.Task.Run(
                        Sub()
                            Dim 목록 = 내보고가져오기(100, _대상키)
                            Try
                                Me.BeginInvoke(New UiCallback(Sub() RenderItems(목록)))
                            Catch
                            End Try
                        End Sub)
                End If
            End Using
        Catch
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' 내 오류보고·제안 목록을 최근 것부터 추려 반환한다(최대 limit건).
    ''' 서버 최근 메시지에서 「내 원글」 + 「내 원글에 달린 답글」(답변) +
    ''' /status(상태/resultVer)만으로 만든다. Nothing = 불러오기 실패.
    ''' </summary>
    Public Shared Function 내보고가져오기(limit As Integer, Optional 대상키 As String = "") As List(Of 내보고항목)
        ' 일반 경로: 내 발신자키. 관리자 모드(대상키 지정)는 그 선생님이 본 화면을 통째로 본다.
        Try
            ' In admin mode the region and school filters are passed empty and 나들 holds the target
            ' key instead of this install's key.
            Dim 관리자 As Boolean = (If(대상키, "").Trim() <> "")
            ' Only the latest 300 messages are scanned. Older reports never appear, and limit is
            ' applied after grouping.
            Dim origin = ServerApiClient.RecentMessages("suggest",
                If(관리자, "", ChatWebApi.MySido()), If(관리자, "", ChatWebApi.MySchoolName()), 0L, 300)
            If origin Is Nothing Then Return Nothing

            Dim 나들 As New HashSet(Of String) From
                {If(관리자, 대상키.Trim(), ChatWebApi.MyClassSenderKey())}

            ' ★ 상태/결과버전 맵(/status 서버 단일 원천) — 발신자키 무관(관리자 모드도).
            Dim 상태맵 As New Dictionary(Of Long, ServerApiClient.StatusItem)
            ' If the status fetch fails, reports still load with empty status, which shows as 접수.
            Try
                Dim sl = ServerApiClient.GetSuggestStatus("suggest")
                If sl IsNot Nothing Then
                    For Each si In sl
                        ' For a repeated MsgNum, the later entry wins.
                        If si IsNot Nothing AndAlso si.MsgNum > 0 Then
                            상태맵(si.MsgNum) = si
                        End If
                    Next
                End If
            Catch
            End Try

            ' 1) 원글: 답글이 아닌 내 글(내 발신자키)만 고른다.
            Dim 원글들 As New List(Of 내보고항목)
            For Each m In origin
                ' ReplyTo <> 0 marks a reply. Only originals become rows.
                If m Is Nothing OrElse m.Num <= 0 OrElse m.ReplyTo <> 0 Then Continue For
                If Not 나들.Contains(If(m.SenderKey, "")) Then Continue For
                If If(m.Content, "") = "(삭제된 메시지)" Then Continue For
                Dim body = If(m.Content, "").Trim
                ' 사진·영상 첨부된 보고도 목록에 내보인다 — 본문이 비면 "[그림 첨부]"로 표시
                If body = "" AndAlso m.FileId > 0 Then body = "[그림 첨부]"
                If body = "" Then Continue For
                Dim it As New 내보고항목() With {.Num = m.Num, .시각 = ShortTime(m.Time),
                                                .마지막활동 = m.Num, .파일글 = (m.FileId > 0)}
                ' 갈래 = 본문 첫머리 표식([오류]/[기능]/[질문])으로 판정
                it.갈래 = 갈래판정(body)
                it.본문 = 머리말떼기(body)
                ' The header is whatever 머리말떼기 removed. For example, "[질문] abc" (8 chars) leaves
                ' "abc" (3), so hl = 5 and 원문머리 = "[질문] ".
                Dim hl = body.Length - it.본문.Length
                If hl > 0 AndAlso hl <= body.Length Then it.원문머리 = body.Substring(0, hl)
                If 상태맵.ContainsKey(m.Num) Then
                    it.상태 = If(상태맵(m.Num).Status, "")
                    it.결과버전 = If(상태맵(m.Num).ResultVer, "")
                End If
                원글들.Add(it)
            Next

            ' 2) 답변 매칭 — 내 원글을 가리키는 남의 답글(ReplyTo = 내 원글 번호)을 답변으로 붙인다.
            For Each m In origin
                If m Is Nothing OrElse m.ReplyTo <= 0 Then Continue For
                ' Replies from the reporter's own keys are skipped, so their follow-ups never
                ' count as the answer.
                If 나들.Contains(If(m.SenderKey, "")) Then Continue For   ' 이지에듀가 단 답변만
                ' When several replies point at one post, the last one in origin order sets 답변.
                ' 마지막활동 keeps the highest number.
                Dim 원글 = 원글들.FirstOrDefault(Function(x) x.Num = m.ReplyTo)
                If 원글 Is Nothing Then Continue For
                Dim t = If(m.Content, "").Trim
                If t = "" OrElse t = "(삭제된 메시지)" Then Continue For
                ' 답변 표식 머리는 떼어낸다.
                If t.StartsWith(ANSWER_TAG) Then t = t.Substring(ANSWER_TAG.Length).Trim
                원글.답변 = t
                If m.Num > 원글.마지막활동 Then 원글.마지막활동 = m.Num
            Next

            ' 3) 사진·영상이 첨부된 글은 직전 항목과 한 묶음으로 묶는다
            '    — 번호 순서대로 훑어, 파일글은 직전 묶음에 넣는다.
            Dim 묶음들 As New List(Of List(Of 내보고항목))
            ' Walks posts in ascending number. A photo or video post joins the group before it.
            ' For example, 10 (text), 11 (file), 12 (file), 13 (text) give [10,11,12] and [13],
            ' and 10 is shown with 첨부수 = 2. A file post with nothing before it starts its own
            ' group.
            For Each it In 원글들.OrderBy(Function(x) x.Num)
                If Not it.파일글 OrElse 묶음들.Count = 0 Then
                    묶음들.Add(New List(Of 내보고항목) From {it})
                Else
                    묶음들(묶음들.Count - 1).Add(it)    ' 첨부 글 → 직전 항목과 한 묶음
                End If
            Next
            Dim 목록 As New List(Of 내보고항목)
            ' Only the first post of a group is listed, so answers and activity on the attached
            ' posts are not shown.
            For Each grp In 묶음들.OrderByDescending(Function(x) x(0).Num)
                Dim r = grp(0)
                r.첨부수 = grp.Count - 1
                목록.Add(r)   ' 대표 = 첫 글
            Next
            ' 최근 것 먼저(묶음 대표=첫 글 번호 내림차순)
            Return 목록.Take(limit).ToList()
        Catch
            ' Any failure returns Nothing, which the list shows as the connection message.
            Return Nothing
        End Try
    End Function

    ''' <summary>본문 첫 줄에서 갈래를 가른다(오류/기능/질문/문의). [제안]은 [기능]과 동등 처리.
    ''' [작업:...] 머리 줄은 그 줄에 적힌 종류(오류/기능)로 가른다.</summary>
    Private Shared Function 갈래판정(body As String) As String
        ' Only the first line decides the kind.
        Dim nl = body.IndexOf(vbLf)
        Dim h = (If(nl >= 0, body.Substring(0, nl), body)).Trim
        If h.StartsWith("[오류]") Then Return "오류"
        If h.StartsWith("[기능]") Then Return "기능"
        If h.StartsWith("[질문]") Then Return "질문"
        If h.StartsWith("[제안]") Then Return "기능"  ' 레거시 제안=기능과 동일.
        ' A [작업: line checks for 오류 before 기능. Anything else counts as 질문.
        If h.StartsWith("[작업:") Then
            If h.Contains("오류") Then Return "오류"
            If h.Contains("기능") Then Return "기능"
            Return "질문"
        End If
        Return "문의"
    End Function

    ''' <summary>본문에서 앞쪽 표식 줄(갈래/[작업] 머리)을 떼어내 사용자가 보낸 본문만 남긴다.</summary>
    Private Shared Function 머리말떼기(body As String) As String
        Dim p = body.Trim
        Dim heads = {"[오류]", "[기능]", "[질문]", "[제안]"}
        For Each h In heads
            If p.StartsWith(h) Then Return p.Substring(h.Length).Trim
        Next
        ' The whole [작업:...] first line is dropped. Without a newline the body is kept as is.
        If p.StartsWith("[작업:") Then
            Dim nl = p.IndexOf(vbLf)
            If nl >= 0 Then Return p.Substring(nl + 1).Trim
            Return p
        End If
        Return p
    End Function

    Private Shared Function ShortTime(t As String) As String
        Dim dt As Date
        ' Parses with the current culture. Unparsable text is shown raw.
        If Date.TryParse(If(t, ""), dt) Then Return dt.ToString("yyyy-MM-dd HH:mm")
        Return If(t, "")
    End Function

    ' ── "새소식" 판정 — 답변·완료 등 내가 아직 보지 않은 변화 ──
    Public Shared Function 새소식표식(items As List(Of 내보고항목)) As String
        ' An empty or missing list gives "". The check then reports no news and nothing is saved.
        If items Is Nothing OrElse items.Count = 0 Then Return ""
        ' The signature is "highest last-activity number|count of items with a result version, 완료
        ' status or answer". For example, items with activity 120 and 95, one of them answered,
        ' give "120|1". A new answer raises the number or the count, so the signature changes.
        Dim 마지막번호 As Long = items.Max(Function(x) x.마지막활동)
        Dim 안본것 = items.Where(Function(x) x.결과버전 <> "" OrElse x.상태 = "완료" OrElse x.답변 <> "").Count()
        Return 마지막번호 & "|" & 안본것
    End Function

    Public Shared Function 새소식있나(items As List(Of 내보고항목)) As Boolean
        Try
            Dim sig = 새소식표식(items)
            If sig = "" Then Return False
            Using k = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(REG_SEEN)
                Dim old = If(k IsNot Nothing, TryCast(k.GetValue("Sig"), String), Nothing)
                ' On first run the key or value is missing, so old is Nothing and differs from any
                ' non-empty signature. That counts as news.
                Return (old <> sig)
            End Using
        Catch
            ' If the registry can't be read, no news is reported.
            Return False
        End Try
    End Function

    Public Shared Sub 새소식본것으로표시(items As List(Of 내보고항목))
        Try
            Dim sig = 새소식표식(items)
            If sig = "" Then Return
            Using k = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(REG_SEEN)
                k.SetValue("Sig", sig)
            End Using
        Catch
        End Try
    End Sub

End Class
End Namespace
