' Shows one of the user's own reports in a window: header chips and a meta line built from the
' report item, an editable body, the reply thread, and the files the user sent with the report. On
' load, one worker fetches the recent-message list twice. 스레드가져오기 groups the replies with their
' trailing attachments and prefetches those into _받은파일. 내그림가져오기 collects the user's own
' attachments. Both results come back to the UI thread through BeginInvoke. Save, reply and delete
' each run their server call off the UI thread and share the _sending flag, and any success sets
' Changed. Attachments written into the body sit below the 그림표식 line, which btnSave_Click cuts off
' before sending.
Imports DevExpress.WindowsMailClient.Win.ClassObj
Imports DevExpress.WindowsMailClient.Win.Forms ' RoundUI (둥근 컨트롤)
Imports DevExpress.WindowsMailClient.Win.Services ' ServerApiClient / ChatWebApi (RecentMessages / DownloadFile)

Namespace Forms
''' <summary>
''' Built around the single item given to the constructor; the form never refetches it, so a
''' successful save writes the new text back into _item.본문, and later reply quotes use that text.
''' </summary>
Public Class MyReportDetailForm
    Inherits EduXtraForm

    Private ReadOnly _item As MyReportsForm.내보고항목
    ''' <summary>
    ''' Save, reply and delete set this before their background call and clear it on the UI thread
    ''' when the call returns; each handler returns early while it is True, so the three actions
    ''' never overlap.
    ''' </summary>
    Private _sending As Boolean = False
    ''' <summary>
    ''' Set to True after any successful save, reply or delete, and never reset by this form.
    ''' </summary>
    Public Property Changed As Boolean = False

    ' (내 그림 보기) 내가 보낸 그림들 — 첨부가 있을 때 불러와 둠
    Private _그림들 As List(Of DevExpress.WindowsMailClient.Win.Services.ChatMsg) = Nothing

    ' 본문 편집창의 "첨부 그림" 구획 표식 — 저장할 때 이 아래 내용은 떼어낸다
    Private Const 그림표식 As String = "──────── 함께 보낸 그림·첨부 ────────"
    ''' <summary>
    ''' Read and written only on the UI thread, inside 문서에넣기.
    ''' </summary>
    Private _붙임시작 As Boolean = False   ' 첨부 그림을 처음 넣을 때 표식을 한 번만 넣으려는 표지

    ' 답변에 딸린 첨부 — 스레드를 가져올 때 미리 받아 두어 제 답글 아래에 바로 그린다 (FileId → 내용)
    Private ReadOnly _받은파일 As New System.Collections.Concurrent.ConcurrentDictionary(Of Integer, Byte())

    Public Sub New(item As MyReportsForm.내보고항목)
        InitializeComponent()
        _item = item
    End Sub

    ''' <summary>
    ''' Runs once. It styles the controls, fills the header and body from _item synchronously, then
    ''' starts the network work; the thread box shows a loading text until 스레드그리기 replaces it.
    ''' </summary>
    Private Sub MyReportDetailForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' 헤더 그라디언트 + 둥근 컨트롤
        Try
            ' Styling failures are swallowed so the rest of the load still runs.
            LanleNixDesign.ApplyHeaderGradient(panHeader)
            If _item.파일글 Then
                ' 그림 보고 — 이 창에서는 고치지 못한다(btnSave는 아래에서 꺼 둔다)
                RoundUI.ApplyRound(btnSave, 8)
            Else
                LanleNixDesign.ApplyPremiumButton(btnSave, Color.FromArgb(228, 183, 105), 8, Nothing)
            End If
            LanleNixDesign.ApplyPremiumButton(btnReply, Color.FromArgb(41, 128, 185), 8, Nothing)
            LanleNixDesign.ApplyPremiumButton(btnDelete, Color.FromArgb(220, 80, 80), 8, Nothing)
            RoundUI.ApplyRound(btnClose, 8)
            RoundUI.ApplyRound(chipKind, 6)
            RoundUI.ApplyRound(chipStatus, 6)
        Catch
        End Try

        ' 헤더 칩 — 어떤 글인지 / 처리 단계
        Dim st As String = If(_item.상태 = "", "접수", _item.상태)
        ' With an empty status the chip reads 접수 and takes the grey branch below.
        chipKind.Text = _item.갈래
        Select Case _item.갈래
            Case "오류"
                chipKind.BackColor = Color.FromArgb(220, 80, 80)
            Case "기능"
                chipKind.BackColor = Color.FromArgb(230, 140, 0)
            Case "질문"
                chipKind.BackColor = Color.FromArgb(41, 128, 185)
            Case Else
                chipKind.BackColor = Color.FromArgb(120, 130, 145)
        End Select
        chipStatus.Text = st
        ' The three finished states share green, 검토중 is orange, and anything else, including the
        ' default 접수, is grey.
        If st = "완료" OrElse st = "반영" OrElse st = "고침" Then
            chipStatus.BackColor = Color.FromArgb(20, 155, 100)
        ElseIf st = "검토중" Then
            chipStatus.BackColor = Color.FromArgb(230, 140, 0)
        Else
            chipStatus.BackColor = Color.FromArgb(120, 130, 145)
        End If

        ' 보낸 시각 + "어느 버전에서 고쳐졌는지" — 같은 줄
        lblMeta.Text = _item.시각 & " 보냄" & If(_item.결과버전 <> "", "   ·   v" & _item.결과버전 & "에서 고쳐졌어요 — 업데이트하면 반영됩니다", "")
        ' The meta line turns green only when a result version exists, matching the colour of the
        ' finished-status chip.
        If _item.결과버전 <> "" Then lblMeta.ForeColor = Color.FromArgb(20, 155, 100)

        ' 본문 — 기본 글꼴을 정하고 본문 텍스트를 담는다.
        Try
            ' The default font is set before the text is loaded, so the loaded body takes it.
            txtBody.Document.DefaultCharacterProperties.FontName = "맑은 고딕"
            txtBody.Document.DefaultCharacterProperties.FontSize = 12.0F
        Catch : End Try
        Try
            ' A Nothing body becomes an empty document here; if the document API throws, the plain
            ' Text property is used instead.
            txtBody.Document.Text = If(_item.본문, "")
        Catch
            txtBody.Text = _item.본문
        End Try

        ' 그림 보고는 고칠 수 없다 — 답장으로 덧붙인다.
        If _item.파일글 Then
            ' File reports get the round style rather than the premium one, and their Save button
            ' is disabled and greyed here by hand.
            txtBody.ReadOnly = True
            btnSave.Enabled = False
            btnSave.BackColor = Color.FromArgb(225, 228, 233)
            btnSave.ForeColor = Color.FromArgb(150, 155, 165)
            lblBodyCap.Text = "내용 (그림 보고는 고칠 수 없어요 — 답장으로 덧붙여 주세요)"
        End If

        ' 답글·덧글 스레드 — RichEdit로 그려야 RTF(서식) 첨부가 보인다.
        Try
            DevExpress.WindowsMailClient.Win.Utils.RichDocIO.에디터차림(txtThread)
            txtThread.Document.Text = "불러오는 중…"
            ' Read-only is set after the placeholder is written; 스레드그리기 and 답변딸림그리기 each lift it
            ' only while they write.
            txtThread.ReadOnly = True
        Catch
        End Try

        ' 답변 목록 + 보낸 그림 목록을 한 번에 비동기로 (같은 서버 메시지 목록을 씀)
        Task.Run(Sub()
                     ' Both fetches run one after the other on this worker and request the same
                     ' message list. 스레드가져오기 also downloads reply attachments before it returns,
                     ' so the thread appears only after those downloads finish.
                     Dim 답글들 = 스레드가져오기()
                     Dim 그림들 = 내그림가져오기()
                     Try
                         ' If BeginInvoke throws, for example because the form's handle is already
                         ' gone, the catch drops both results.
                         Me.BeginInvoke(Sub()
                                            스레드그리기(답글들)
                                            ' Assigned on the UI thread, so btnViewImg_Click reads
                                            ' it without locking.
                                            _그림들 = 그림들
                                            If 그림들 IsNot Nothing AndAlso 그림들.Count > 0 Then
                                                ' 그림 보기 — 삭제(btnDelete) 옆에 나란히 둔다
                                                btnViewImg.Text = "🖥 보낸 그림 보기 (" & 그림들.Count & ")"
                                                ' Placed to the right of the delete button with the
                                                ' same top and height; it keeps its own width.
                                                btnViewImg.SetBounds(btnDelete.Right + 10, btnDelete.Top, btnViewImg.Width, btnDelete.Height)
                                                btnViewImg.Visible = True
                                                ' 보낸 그림을 본문(편집창)에도 넣는다
                                                본문에붙이기(그림들)
                                            End If
                                        End Sub)
                     Catch
                     End Try
                 End Sub)
    End Sub

    ' ── 보낸 첨부를 본문 편집창에 넣는다. 파일은 백그라운드에서 받고, 넣기는 UI 스레드에서 한다.
    Private Sub 본문에붙이기(items As List(Of DevExpress.WindowsMailClient.Win.Services.ChatMsg))
        ' Nothing or an empty list does nothing.
        If items Is Nothing OrElse items.Count = 0 Then Return
        ' Copied so the worker loop is not tied to the caller's list.
        Dim snapshot As List(Of DevExpress.WindowsMailClient.Win.Services.ChatMsg) = items.ToList()
        Task.Run(Sub()
                     For Each m In snapshot
                         Dim bytes As Byte() = Nothing
                         Try
                             ' DownloadFile returns a pair whose Item2 is the file content. A
                             ' thrown error or a Nothing result leaves bytes as Nothing, and 문서에넣기
                             ' then writes the file name instead of a picture.
                             Dim r = DevExpress.WindowsMailClient.Win.Services.ChatWebApi.DownloadFile(m.FileId)
                             If r IsNot Nothing Then bytes = r.Item2
                         Catch
                         End Try
                         Try
                             ' Invoke makes the worker wait until each item is inserted, so
                             ' attachments land in the body in list order; if the call throws,
                             ' that item is skipped and the loop continues.
                             Me.Invoke(Sub() 문서에넣기(m, bytes))
                         Catch
                         End Try
                     Next
                 End Sub)
    End Sub

    ' UI 스레드 — 그림이면 본문 폭에 맞춰 문서에 붙이고, 그림이 아니면 파일 이름을 적는다.
    Private Sub 문서에넣기(m As DevExpress.WindowsMailClient.Win.Services.ChatMsg, bytes As Byte())
        Try
            If txtBody.IsDisposed Then Return
            ' File reports keep the body read-only; it is unlocked only for the insert and then
            ' set back to its earlier state.
            Dim wasReadOnly As Boolean = txtBody.ReadOnly
            txtBody.ReadOnly = False
            Dim doc = txtBody.Document

            ' 그림 디코드. 그림이 아니면 Nothing.
            Dim img As Image = Nothing
            If bytes IsNot Nothing AndAlso bytes.Length > 0 Then
                ' Bytes that do not decode as an image, such as a document file, leave img as
                ' Nothing and take the file-name path.
                Try : img = Image.FromStream(New IO.MemoryStream(bytes))
                Catch : img = Nothing : End Try
            End If

            ' '첨부 그림' 표식은 한 번만 — 저장할 때 이 아래는 떼어낸다.
            If Not _붙임시작 Then
                ' The marker goes on its own line after the existing text; btnSave_Click finds it
                ' by ordinal search.
                doc.AppendText(Environment.NewLine & 그림표식 & Environment.NewLine)
                _붙임시작 = True
            End If

            doc.AppendText(Environment.NewLine)
            If img IsNot Nothing Then
                ' 그림 — 본문 폭보다 넓으면 비율을 지켜 줄여 넣는다.
                Dim pic = doc.Images.Append(img)
                Try
                    ' Worked example: a 644-pixel-wide panel gives a limit of 600, and a 1200×800
                    ' picture is scaled by 0.5 to 600×400. The floor of 200 applies when the panel
                    ' is narrower than 244.
                    Dim 최대폭 As Single = Math.Max(200, pnlBody.ClientSize.Width - 44)
                    If pic.Size.Width > 최대폭 Then
                        Dim k As Single = 최대폭 / pic.Size.Width
                        pic.Size = New SizeF(pic.Size.Width * k, pic.Size.Height * k)
                    End If
                Catch
                End Try
            Else
                ' 그림이 아니면 — 파일 이름만 적는다.
                Dim fn As String = If(m.FileName, "")
                ' With no file name, the message Content with the [파일] tag removed is used; if
                ' both are Nothing, only the clip icon is written.
                If fn = "" Then fn = If(m.Content, "").Replace("[파일]", "").Trim()
                doc.AppendText("📎 " & fn & "   (아래 [보낸 그림 보기]에서 열 수 있어요)")
            End If

            txtBody.ReadOnly = wasReadOnly
        Catch
        End Try
    End Sub

    ' ── 보낸 그림 — "내가 보낸" 첨부만. 답변 스레드의 첨부는 제외.
    Private Function 내그림가져오기() As List(Of DevExpress.WindowsMailClient.Win.Services.ChatMsg)
        ' Returns an empty list, never Nothing, when the snapshot is missing or anything throws,
        ' so the Load callback can test Count directly.
        Dim gs As New List(Of DevExpress.WindowsMailClient.Win.Services.ChatMsg)
        Try
            ' Uses the same channel, region, school and 0 and 300 arguments as 스레드가져오기.
            Dim snap = DevExpress.WindowsMailClient.Win.Services.ServerApiClient.RecentMessages("suggest",
                DevExpress.WindowsMailClient.Win.Services.ChatWebApi.MySido(), DevExpress.WindowsMailClient.Win.Services.ChatWebApi.MySchoolName(), 0, 300)
            If snap Is Nothing Then Return gs
            ' Sorted by Num, so the scan after the report follows posting order.
            Dim all = snap.Where(Function(x) x IsNot Nothing).OrderBy(Function(x) x.Num).ToList()
            ' 서버가 준 보낸이 키로 '내 보고'를 찾는다 — SenderName은 표시용이라 못 쓴다.
            Dim 내보냄키 As String = ""
            For Each x In all
                ' If the report is not in the snapshot the key stays empty, and only follow-up
                ' files with an empty sender key can join the group.
                If x.Num = _item.Num Then 내보냄키 = If(x.SenderKey, "")
            Next

            ' 이 보고 자체의 첨부 + 바로 뒤에 같은 보낸이가 이어 보낸 첨부(10분 안).
            ' 답변·덧글은 건너뛰고, 다른 메시지가 끼면 묶음을 끊는다.
            Dim 시작 As DateTime = DateTime.MinValue
            For Each x In all
                If x.Num = _item.Num Then
                    ' A time that fails to parse leaves 시작 at MinValue, which switches off the
                    ' ten-minute check below.
                    DateTime.TryParse(If(x.Time, ""), 시작)
                    If x.FileId > 0 Then gs.Add(x)
                End If
            Next
            For Each x In all
                ' Worked example: report 50 was sent at 14:00. Message 51 is a reply and is
                ' skipped; 52 is a file from the same key at 14:08 and is added; 53, a file at
                ' 14:12, ends the group. A text message with FileId 0 would also end it.
                If x.Num <= _item.Num Then Continue For
                If x.ReplyTo <> 0 Then Continue For          ' 답변·덧글은 제외
                If x.FileId <= 0 OrElse (If(x.SenderKey, "") <> 내보냄키) Then Exit For
                Dim 시각 As DateTime
                If 시작 <> DateTime.MinValue AndAlso DateTime.TryParse(If(x.Time, ""), 시각) Then
                    If Math.Abs((시각 - 시작).TotalMinutes) > 10 Then Exit For   ' 시간이 벌어지면 묶음 끝
                End If
                gs.Add(x)
            Next
        Catch
        End Try
        Return gs
    End Function

    ' (내 그림 보기) — 창 안의 뷰어. 이전/다음으로 넘겨 본다.
    Private Sub btnViewImg_Click(sender As Object, e As EventArgs) Handles btnViewImg.Click
        ' Nothing to show means no dialog opens.
        If _그림들 Is Nothing OrElse _그림들.Count = 0 Then Return
        Dim i As Integer = 0
        ' Decoded images keyed by position. They live until the dialog closes and are disposed
        ' after it.
        Dim imgCache As New Dictionary(Of Integer, Image)
        ' Worked example: a 1920×1040 working area gives the 1200×860 cap, while 1024×768 gives
        ' 944×688.
        Dim wa = Screen.FromControl(Me).WorkingArea                  ' 작업 영역에 맞춰 창 크기를 정한다
        Dim f As New Form With {.Text = "내가 보낸 그림", .StartPosition = FormStartPosition.CenterParent,
                                .BackColor = Color.FromArgb(24, 26, 30),
                                .Size = New Size(Math.Min(1200, wa.Width - 80), Math.Min(860, wa.Height - 80))}

        ' 윗줄: "그림 n / 총" 카운터 + 버튼들. (오른쪽 정렬은 ClientSize.Width로)
        Dim top As New Panel With {.Dock = DockStyle.Top, .Height = 42, .BackColor = Color.FromArgb(34, 38, 46)}
        Dim pb As New PictureBox With {.Dock = DockStyle.Fill, .SizeMode = PictureBoxSizeMode.Zoom, .BackColor = Color.FromArgb(24, 26, 30)}

        Dim cnt As New Label With {.AutoSize = True, .Location = New Point(14, 11),
                                   .ForeColor = Color.FromArgb(220, 228, 238), .BackColor = Color.Transparent,
                                   .Font = New Font("맑은 고딕", 10.5F)}
        top.Controls.Add(cnt)

        ' Each button made here is added to the top panel and anchored right, so resizing keeps it
        ' at the right edge.
        Dim mkBtn = Function(txt As String, w As Integer) As Button
                        Dim b As New Button With {.Text = txt, .Size = New Size(w, 28), .Top = 7,
                                               .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(52, 60, 74),
                                               .ForeColor = Color.FromArgb(225, 232, 242),
                                               .Font = New Font("맑은 고딕", 9.5F),
                                               .Cursor = Cursors.Hand,
                                               .Anchor = AnchorStyles.Top Or AnchorStyles.Right}   ' 창 오른쪽 모서리에 고정
                        b.FlatAppearance.BorderSize = 0
                        top.Controls.Add(b) : Return b
                    End Function
        ' 버튼 — 이전/다음/닫기. 위치는 오른쪽 끝 기준(닫기·다음·이전 순), Anchor도 겸함.
        Dim prevBtn As Button = mkBtn("◀ 이전", 72)
        Dim nextBtn As Button = mkBtn("다음 ▶", 72)
        Dim closeBtn As Button = mkBtn("닫기", 62)
        ' The order matters. layoutBtns places these from right to left, and the handlers below
        ' use index 0 for close, 1 for next and 2 for previous.
        Dim btns As Button() = {closeBtn, nextBtn, prevBtn}

        Dim layoutBtns = Sub()
                             ' Worked example: with a client width of 800, close goes at 724, next
                             ' at 644 and previous at 564, with 8-pixel gaps and a 14-pixel right
                             ' margin.
                             Dim x As Integer = f.ClientSize.Width - 14
                             For Each b In btns
                                 x -= b.Width : b.Left = x : x -= 8
                             Next
                             ' With one picture, only the close button shows.
                             btns(2).Visible = _그림들.Count > 1     ' 그림 하나면 이전/다음 숨김
                             btns(1).Visible = _그림들.Count > 1
                         End Sub

        ' The counter is 1-based. A cached image shows at once; otherwise the box is cleared and
        ' the file is fetched in the background.
        Dim show As Action = Sub()
                                 cnt.Text = "그림 " & (i + 1) & " / " & _그림들.Count
                                 If imgCache.ContainsKey(i) Then
                                     pb.Image = imgCache(i)
                                 Else
                                     pb.Image = Nothing
                                     ' idx and fid record the position at request time. The
                                     ' finished image is cached under idx but shown only if the
                                     ' user is still on that position.
                                     Dim idx = i, fid = _그림들(idx).FileId
                                     Task.Run(Sub()
                                                  Try
                                                      Dim res = DevExpress.WindowsMailClient.Win.Services.ChatWebApi.DownloadFile(fid)
                                                      If res Is Nothing OrElse res.Item2 Is Nothing OrElse res.Item2.Length = 0 Then Return
                                                      Dim im = Image.FromStream(New IO.MemoryStream(res.Item2))
                                                      ' The cache is written on the dialog's UI thread, so
                                                      ' the plain Dictionary is never touched from two
                                                      ' threads.
                                                      f.BeginInvoke(Sub()
                                                                        imgCache(idx) = im
                                                                        If idx = i AndAlso Not pb.IsDisposed Then pb.Image = im
                                                                    End Sub)
                                                  Catch
                                                  End Try
                                              End Sub)
                                 End If
                             End Sub

        AddHandler f.Resize, Sub() layoutBtns()
        AddHandler btns(2).Click, Sub()
                                      ' Wraps around: with 3 pictures, previous from 0 gives (0 -
                                      ' 1 + 3) Mod 3 = 2.
                                      i = (i - 1 + _그림들.Count) Mod _그림들.Count
                                      show()
                                  End Sub
        AddHandler btns(1).Click, Sub()
                                      ' Next from the last picture wraps back to 0.
                                      i = (i + 1) Mod _그림들.Count
                                      show()
                                  End Sub
        AddHandler btns(0).Click, Sub() f.Close()
        ' KeyPreview lets the arrow and Escape keys reach the form even while a button has focus.
        f.KeyPreview = True
        AddHandler f.KeyDown, Sub(s2, e2)
                                  If e2.KeyCode = Keys.Right Then btns(1).PerformClick()
                                  If e2.KeyCode = Keys.Left Then btns(2).PerformClick()
                                  If e2.KeyCode = Keys.Escape Then f.Close()
                              End Sub
        ' pb is added before top, so the docked header takes its strip first and the picture fills
        ' the rest.
        f.Controls.Add(pb)
        f.Controls.Add(top)
        layoutBtns() : show()
        ' ShowDialog blocks until the viewer closes, so the cleanup below runs only afterwards.
        f.ShowDialog(Me)
        ' The picture box lets go of its image before the cached images are disposed; the fonts
        ' created for the counter and buttons are then disposed here.
        pb.Image = Nothing
        For Each ci In imgCache.Values : ci.Dispose() : Next
        f.Dispose()
        cnt.Font.Dispose()
        For Each fb In btns : fb.Font.Dispose() : Next
    End Sub

    ' 이 보고에 달린 답글 하나와, 그 뒤에 같은 보낸이가 이어 보낸 첨부들
    Private Class 답글
        Public Msg As DevExpress.WindowsMailClient.Win.Services.ChatMsg
        ''' <summary>
        ''' True when the reply's SenderKey equals the current class sender key.
        ''' </summary>
        Public 내것 As Boolean
        ''' <summary>
        ''' Attachments that directly follow the reply from the same sender, in Num order.
        ''' </summary>
        Public 파일들 As New List(Of DevExpress.WindowsMailClient.Win.Services.ChatMsg)
    End Class

    ''' <summary>
    ''' Returns Nothing when the list cannot be fetched or anything throws, and an empty list when
    ''' the report has no replies; 스레드그리기 shows a different message for each case.
    ''' </summary>
    Private Function 스레드가져오기() As List(Of 답글)
        Dim list As New List(Of 답글)()
        Try
            Dim snap = DevExpress.WindowsMailClient.Win.Services.ServerApiClient.RecentMessages("suggest",
                DevExpress.WindowsMailClient.Win.Services.ChatWebApi.MySido(), DevExpress.WindowsMailClient.Win.Services.ChatWebApi.MySchoolName(), 0, 300)
            If snap Is Nothing Then Return Nothing
            ' 반이 바뀌어도 내 과거 답변은 내 것으로 보여야 하므로, 이름(SenderName)이 아니라
            ' 보낸이 키(SenderKey)로 판별한다.
            Dim mine As New HashSet(Of String) From {DevExpress.WindowsMailClient.Win.Services.ChatWebApi.MyClassSenderKey()}
            Dim all = snap.Where(Function(x) x IsNot Nothing).OrderBy(Function(x) x.Num).ToList()

            ' 이 보고의 답글 — ReplyTo로 찾는다. 바로 뒤에 같은 보낸이가 이어 보낸 첨부는 그 답글에 묶는다.
            For i As Integer = 0 To all.Count - 1
                Dim x = all(i)
                ' Only messages whose ReplyTo is this report's Num are listed.
                If x.ReplyTo <> _item.Num Then Continue For
                Dim t As String = If(x.Content, "").Trim()
                If t = "" OrElse t = "(삭제된 메시지)" Then Continue For   ' 빈 말풍선/삭제 흔적 제외
                Dim r As New 답글 With {.Msg = x, .내것 = mine.Contains(If(x.SenderKey, ""))}
                For j As Integer = i + 1 To all.Count - 1
                    Dim nxt = all(j)
                    If nxt.ReplyTo <> 0 Then Exit For               ' 다른 답글이 시작되면 묶음 끝
                    ' Worked example: reply 60 by key K, then files 61 and 62 by K, then text 63
                    ' gives the files 61 and 62. A file from another key would end the group at
                    ' that point.
                    If nxt.FileId <= 0 OrElse (If(nxt.SenderKey, "") <> If(x.SenderKey, "")) Then Exit For
                    r.파일들.Add(nxt)
                Next
                list.Add(r)
            Next
            For Each r In list
                ' When a reply has an .rtf attachment only that file is prefetched, matching what
                ' 답변딸림그리기 draws; otherwise every attachment is prefetched.
                Dim 글 = r.파일들.FirstOrDefault(Function(f) (If(f.FileName, "")).EndsWith(".rtf", StringComparison.OrdinalIgnoreCase))
                For Each f In If(글 Is Nothing, r.파일들, New List(Of DevExpress.WindowsMailClient.Win.Services.ChatMsg) From {글})
                    Dim b As Byte() = Nothing
                    ' Bytes already held are not downloaded again.
                    If _받은파일.TryGetValue(f.FileId, b) AndAlso b IsNot Nothing Then Continue For
                    Try
                        Dim res = DevExpress.WindowsMailClient.Win.Services.ChatWebApi.DownloadFile(f.FileId)
                        ' A failed download is stored as Nothing so the key exists; 답변딸림그리기 then
                        ' finds every key present and draws at once.
                        _받은파일(f.FileId) = If(res Is Nothing, Nothing, res.Item2)
                    Catch
                        _받은파일(f.FileId) = Nothing
                    End Try
                Next
            Next
        Catch
            Return Nothing
        End Try
        Return list
    End Function

    ' 답변 스레드 — 각 답글을 대화식으로 그린다. 답글에 딸린 첨부는 그 답글 아래에 이어 붙인다.
    Private Sub 스레드그리기(답글들 As List(Of 답글))
        Try
            txtThread.ReadOnly = False
            ' The thread is cleared first, so calling this again after a reply rebuilds it from
            ' scratch.
            txtThread.Document.Text = ""
            If 답글들 Is Nothing Then
                txtThread.Document.Text = "답변을 불러오지 못했습니다. 인터넷 연결을 확인해 주세요."
                txtThread.ReadOnly = True
                Return
            End If
            If 답글들.Count = 0 Then
                txtThread.Document.Text = "아직 답변이 없습니다."
                txtThread.ReadOnly = True
                Return
            End If
            For Each r In 답글들
                Dim 내용 As String = If(r.Msg.Content, "").Trim()
                ' A leading fixed answer tag is removed, since the label line already names the
                ' sender.
                If 내용.StartsWith("🏢 quarivio 답변") Then 내용 = 내용.Substring("🏢 quarivio 답변".Length).Trim()
                ' The label shows the sender, then the time formatted by ShortTime.
                Dim label As String = If(r.내것, "나  ", "quarivio  ") & "· " & ShortTime(r.Msg.Time)
                Dim head = txtThread.Document.AppendText(label & Environment.NewLine)
                Try
                    ' Bold and colour apply only to the range of the label line just appended.
                    Dim cp = txtThread.Document.BeginUpdateCharacters(head)
                    cp.Bold = True
                    cp.ForeColor = If(r.내것, Color.FromArgb(70, 80, 95), Color.FromArgb(20, 120, 80))
                    txtThread.Document.EndUpdateCharacters(cp)
                Catch : End Try
                ' RTF 첨부가 있으면 그 내용이 곧 본문이므로 글은 따로 적지 않는다(첨부를 못 붙이면 글로 대신한다).
                Dim has_rtf = r.파일들.Any(Function(x) (If(x.FileName, "")).EndsWith(".rtf", StringComparison.OrdinalIgnoreCase))
                ' Example: a reply with a notes.rtf attachment writes no text line, because the
                ' RTF content stands for the body.
                If Not has_rtf Then txtThread.Document.AppendText(내용 & Environment.NewLine)
                ' The text is passed as the fallback only when it was held back, so it appears if
                ' the RTF cannot be appended.
                If r.파일들.Count > 0 Then 답변딸림그리기(r.파일들, If(has_rtf, 내용, ""))
                txtThread.Document.AppendText(Environment.NewLine)
            Next
            txtThread.ReadOnly = True
        Catch
        End Try
    End Sub

    ' 답변에 딸린 첨부들을 보여준다. RTF 첨부가 있으면 그것 하나만, 없으면 모든 첨부를
    ' 받아 스레드 끝에 이어 붙인다(그림은 그림으로, 그 밖의 파일은 이름으로).
    Private Sub 답변딸림그리기(파일들 As List(Of DevExpress.WindowsMailClient.Win.Services.ChatMsg), Optional 폴백글 As String = "")
        ' Chooses the same files as the prefetch in 스레드가져오기: the first .rtf file alone, or every
        ' attachment.
        Dim 글 = 파일들.FirstOrDefault(Function(x) (If(x.FileName, "")).EndsWith(".rtf", StringComparison.OrdinalIgnoreCase))
        Dim 그림들 As List(Of DevExpress.WindowsMailClient.Win.Services.ChatMsg)
        If 글 Is Nothing Then
            그림들 = 파일들.ToList()
        Else
            그림들 = New List(Of DevExpress.WindowsMailClient.Win.Services.ChatMsg) From {글}
        End If
        ' 그리기 runs either inline on the UI thread or on a worker. Each item still goes through
        ' Me.Invoke, which runs the delegate directly when called from the UI thread.
        Dim 그리기 As Action = Sub()
                     For Each m In 그림들
                         Dim bytes As Byte() = Nothing
                         Try
                             ' Cached bytes are used when present, and only missing keys trigger a
                             ' download, so an inline run makes no network call.
                             If Not _받은파일.TryGetValue(m.FileId, bytes) Then
                                 Dim r = DevExpress.WindowsMailClient.Win.Services.ChatWebApi.DownloadFile(m.FileId)
                                 If r IsNot Nothing Then bytes = r.Item2
                             End If
                         Catch
                         End Try
                         Try
                             Me.Invoke(Sub()
                                           Try
                                               ' Empty or missing content draws nothing for that
                                               ' item.
                                               If txtThread.IsDisposed OrElse bytes Is Nothing OrElse bytes.Length = 0 Then Return
                                               txtThread.ReadOnly = False
                                               Dim fname As String = If(m.FileName, "")
                                               If fname.EndsWith(".rtf", StringComparison.OrdinalIgnoreCase) Then
                                                   ' RTF이어붙이기 reports success; on failure the fallback
                                                   ' text is written only if one was given.
                                                   Dim ok = DevExpress.WindowsMailClient.Win.Utils.RichDocIO.RTF이어붙이기(txtThread, bytes)
                                                   If Not ok Then
                                                       If 폴백글 <> "" Then
                                                           txtThread.Document.AppendText(폴백글 & Environment.NewLine)
                                                       End If
                                                   End If
                                               Else
                                                   Dim img As Image = Nothing
                                                   Try
                                                       img = Image.FromStream(New IO.MemoryStream(bytes))
                                                   Catch
                                                       img = Nothing
                                                   End Try
                                                   If img IsNot Nothing Then
                                                       ' 그림 — 스레드 칸 폭에 맞춰 넣는다.
                                                       DevExpress.WindowsMailClient.Win.Utils.RichDocIO.그림넣기(txtThread, img,
                                                                Math.Max(240, pnlThread.ClientSize.Width - 44))
                                                   Else
                                                       ' 그림이 아닌 첨부(일반 파일)는 이름으로 표기한다.
                                                       txtThread.Document.AppendText("📎 " & fname & Environment.NewLine)
                                                   End If
                                               End If
                                               txtThread.ReadOnly = True
                                           Catch
                                           End Try
                                       End Sub)
                         Catch
                         End Try
                     Next
                 End Sub
        ' When every needed file was prefetched, drawing happens at once and the attachments land
        ' right under their reply. Otherwise it runs on a worker, and the items are appended
        ' later, after whatever 스레드그리기 has written by then.
        If 그림들.All(Function(x) _받은파일.ContainsKey(x.FileId)) Then 그리기() Else Task.Run(그리기)
    End Sub

    ''' <summary>
    ''' Parsable times are shown as "yyyy-MM-dd HH:mm"; anything else is returned as is, with
    ''' Nothing becoming empty.
    ''' </summary>
    Private Shared Function ShortTime(t As String) As String
        Dim dt As DateTime
        If DateTime.TryParse(If(t, ""), dt) Then Return dt.ToString("yyyy-MM-dd HH:mm")
        Return If(t, "")
    End Function

    ' ── [수정 저장] — 편집창의 본문을 서버의 본문과 바꾼다.
    '   첨부 그림 구획 아래는 떼어내 그림이 본문에 섞이지 않게 한다.
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim txt As String = ""
        Try
            txt = txtBody.Document.Text
        Catch
            txt = txtBody.Text
        End Try
        ' 첨부 그림 구획 아래는 떼어낸다 — 그림은 본문이 아니다
        Dim m = txt.IndexOf(그림표식, StringComparison.Ordinal)
        If m >= 0 Then txt = txt.Substring(0, m)
        txt = txt.Trim()

        ' A body that is empty after the cut and trim is refused before any server call.
        If txt = "" Then
            DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("내용을 적어 주세요.", "보고 내용", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        ' 이중 실행 방지
        If _sending Then Return
        _sending = True
        ' Only Save is disabled here; reply and delete are held back by _sending.
        btnSave.Enabled = False
        Task.Run(Sub()
                     ' The server receives the 원문머리 prefix joined with the edited text, while the
                     ' local item below keeps only the edited text.
                     Dim ok As Boolean
                     ' 원문 머리(_item.원문머리)를 앞에 붙여 저장한다.
                     ok = DevExpress.WindowsMailClient.Win.Services.ChatWebApi.EditMessage(
                              _item.Num, _item.원문머리 & txt, DevExpress.WindowsMailClient.Win.Services.ChatWebApi.MyClassSenderKey())
                     Try
                         Me.BeginInvoke(Sub()
                                           _sending = False
                                           btnSave.Enabled = True
                                           If ok Then
                                               Changed = True
                                               ' Writing the new text back into _item means later
                                               ' reply quotes use it.
                                               _item.본문 = txt
                                               DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("고친 내용을 저장했습니다.", "보고 내용", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                           Else
                                               DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("저장하지 못했습니다. 인터넷 연결을 확인해 주세요.", "보고 내용", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                           End If
                                       End Sub)
                     Catch : End Try
                 End Sub)
    End Sub

    ' ── 답장 보내기: 이 보고에 답글을 단다.
    Private Sub btnReply_Click(sender As Object, e As EventArgs) Handles btnReply.Click
        ' A blank reply is refused and focus goes back to the input box.
        Dim txt As String = txtReply.Text.Trim()
        If txt = "" Then
            DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("답장 내용을 적어 주세요.", "보고 내용", MessageBoxButtons.OK, MessageBoxIcon.Information)
            txtReply.Focus() : Return
        End If
        If _sending Then Return
        _sending = True
        btnReply.Enabled = False
        Task.Run(Sub()
                     ' 어느 글에 다는 답인지 — 원래 글을 한 줄로 짧게 인용한다.
                     Dim 원 As String = _item.본문.Replace(vbCrLf, " ").Replace(vbLf, " ")
                     If 원.Length > 60 Then 원 = 원.Substring(0, 60)
                     ' Sent on the suggest channel with this report's Num as the reply target,
                     ' which is how 스레드가져오기 finds it again.
                     Dim ok = DevExpress.WindowsMailClient.Win.Services.ChatWebApi.Send("suggest", txt, _item.Num, "나", 원, 0, "", DevExpress.WindowsMailClient.Win.Services.ChatWebApi.MyClassSenderKey())
                     ' The thread is refetched only after a successful send, on the same worker,
                     ' so the redraw already includes the new reply.
                     Dim 새답글들 = If(ok, 스레드가져오기(), Nothing)
                     Try
                         Me.BeginInvoke(Sub()
                                           _sending = False
                                           btnReply.Enabled = True
                                           If ok Then
                                               Changed = True
                                               txtReply.Text = ""
                                               스레드그리기(새답글들)
                                           Else
                                               DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("보내지 못했습니다. 인터넷 연결을 확인해 주세요.", "보고 내용", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                           End If
                                       End Sub)
                     Catch : End Try
                 End Sub)
    End Sub

    ' ── 삭제: 확인을 받은 뒤 서버에서 이 보고를 지우고 창을 닫는다.
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        If _sending Then Return
        ' Needs explicit confirmation; any answer other than Yes cancels.
        If DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("이 보고를 삭제할까요?", "보고 내용", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
        _sending = True
        btnDelete.Enabled = False
        Task.Run(Sub()
                     ' Deletes by the report's Num along with the current class sender key.
                     Dim ok = DevExpress.WindowsMailClient.Win.Services.ChatWebApi.DeleteMessage(_item.Num, DevExpress.WindowsMailClient.Win.Services.ChatWebApi.MyClassSenderKey())
                     Try
                         Me.BeginInvoke(Sub()
                                           _sending = False
                                           btnDelete.Enabled = True
                                           If ok Then
                                               Changed = True
                                               ' Changed is set before closing, so the caller sees
                                               ' it once the form is gone.
                                               Me.Close()
                                           Else
                                               DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("삭제하지 못했습니다. 인터넷 연결을 확인해 주세요.", "보고 내용", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                           End If
                                       End Sub)
                     Catch : End Try
                 End Sub)
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
End Namespace
