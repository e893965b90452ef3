Namespace Forms
Partial Public Class HomeForm
    Inherits EduXtraForm

    ' 서버 버전 (홈버전_서버붙이기가 채워 보인다). 바닥줄 "내 버전" 옆.
    Private lbl홈서버 As DevExpress.XtraEditors.LabelControl = Nothing

    ' ── 윗줄 칩 ──────────────────────────────────────────────────────────────
    ' 이지에듀채팅: 채팅 창은 하나만 연다. room 을 주면 그 방으로 연다(채팅 창이 열 때 가져가는 방).
    Private Sub LaunchChatChip(room As String)
        If If(room, "") <> "" Then Services.ChatWebApi.PendingRoom = room
        WriteChatIdentity()
        LaunchForm(Of ChatForm)()
    End Sub

    Private Sub Open질문답변()
        Open오류보고("질문")
    End Sub

    ' 이지에듀 팁: 시작화면 타일과 같은 실행 파일(Tip\EasyeduTip.exe, 없으면 실행 폴더).
    Private Sub OpenTip()
        If Services.PreviewGate.준비중("팁") Then Return
        Dim p As String = IO.Path.Combine(AppSettings.GetBasePath(), "Tip", "EasyeduTip.exe")
        If Not IO.File.Exists(p) Then p = IO.Path.Combine(AppSettings.GetBasePath(), "EasyeduTip.exe")
        If Not IO.File.Exists(p) Then
            PrettyBox("이지에듀 팁은 준비 중입니다." & Environment.NewLine & "조금만 기다려 주세요.", "이지에듀 팁")
            Return
        End If
        Try
            Process.Start(New ProcessStartInfo(p) With {.UseShellExecute = True, .WorkingDirectory = IO.Path.GetDirectoryName(p)})
        Catch ex As Exception
            PrettyBox("이지에듀 팁 실행 오류: " & ex.Message, "알림")
        End Try
    End Sub

    ' ── 온라인 모드: 켜 두면 홈을 닫을 때 바뀐 내 자료(DB)를 서버 보관본("-온라인-" 칸)에 올린다 ──
    Private Const MainKey As String = "Software\EasyEdu\Main"

    Private Function ReadMain(name As String) As String
        Try
            Using k = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(MainKey)
                If k IsNot Nothing Then Return Convert.ToString(k.GetValue(name, ""))
            End Using
        Catch
        End Try
        Return ""
    End Function

    Private Sub WriteMain(name As String, value As String)
        Try
            Using k = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(MainKey)
                k.SetValue(name, value)
            End Using
        Catch
        End Try
    End Sub

    Private Function LoadOnlineMode() As Boolean
        Return ReadMain("OnlineMode") = "1"
    End Function

    ' 자료받기 창이 "온라인(자동)"으로 보여 주는 칸: "<연도>-<학년>-<반>-<교사>-온라인-<날짜>" (하루 한 벌)
    Private Function OnlineSlot() As String
        Return AppSettings.gYear & "-" & AppSettings.gHaknyun & "-" & AppSettings.gBan & "-" & AppSettings.gTeacher &
               "-온라인-" & DateTime.Now.ToString("yyyyMMdd")
    End Function

    ' 올린 파일의 수정 시각과 올린 때를 적어 둔다(다음 닫기 때 바뀐 것만 올리도록).
    Private Sub MarkSynced(city As String, school As String, slot As String, path As String)
        WriteMain("DbUploadMtime", New IO.FileInfo(path).LastWriteTime.Ticks.ToString())
        WriteMain("DbUploadTime", DateTime.Now.ToString("yyyy-MM-dd HH:mm"))
        WriteMain("DbUploadSlot", city & "|" & school & "|" & slot)
    End Sub

    ' 최종 저장 칩: 온라인 모드일 때만 보이고, 마지막으로 올린 때를 보인다.
    Private Sub RefreshLastSave()
        If chipSave Is Nothing OrElse chipSave.IsDisposed Then Return
        Dim t As String = ReadMain("DbUploadTime")
        lblSaveTxt.Text = "최종 저장: " & If(t = "", "없음", t)
        chipSave.Visible = _onlineMode
        LayoutTop()
    End Sub

    ' 최종 저장 칩 누름: 지금 내 자료를 서버 보관본에 올린다.
    Private Sub OnLastSaveClick()
        Dim path As String = DataDownloadForm.DbFilePath()
        Dim gC As String = AppSettings.gCity, gS As String = AppSettings.gSchool, gSlot As String = OnlineSlot()
        If Not IO.File.Exists(path) OrElse gC = "" OrElse gS = "" Then
            PrettyBox("올릴 내 자료(DB)나 학교 정보가 없습니다.", "최종 저장")
            Return
        End If
        lblSaveTxt.Text = "최종 저장: 올리는 중…"
        Task.Run(Sub()
                     Dim ok As Boolean = False
                     Try
                         ok = Services.EduApiClient.UploadDbFile(gC, gS, gSlot, path, AppSettings.gYear, Nothing).GetValueOrDefault()
                         If ok Then MarkSynced(gC, gS, gSlot, path)
                     Catch
                     End Try
                     Try
                         BeginInvoke(New UiCallback(Sub()
                                                        RefreshLastSave()
                                                        If Not ok Then PrettyBox("서버에 올리지 못했습니다. 인터넷 연결을 확인해 주세요.", "최종 저장")
                                                    End Sub))
                     Catch
                     End Try
                 End Sub)
    End Sub

    ' 온라인 칩: 온라인 모드를 켜고 끈다.
    Private Sub OpenOnline()
        Dim q As String = If(_onlineMode,
            "온라인 모드를 끌까요?" & Environment.NewLine & "끄면 홈을 닫을 때 내 자료를 서버에 올리지 않습니다.",
            "온라인 모드를 켤까요?" & Environment.NewLine & "켜 두면 홈을 닫을 때 바뀐 내 자료(DB)를 서버 보관본에 올립니다.")
        If PrettyBox(q, "온라인", True) <> DialogResult.Yes Then Return
        _onlineMode = Not _onlineMode
        WriteMain("OnlineMode", If(_onlineMode, "1", "0"))
        Dim chip = TryCast(chipOnline, DevExpress.XtraEditors.PanelControl)
        If chip IsNot Nothing Then chip.Appearance.BackColor = If(_onlineMode, cOnline, cGray) : chip.Invalidate()
        RefreshLastSave()
    End Sub

    ' ── 단계 메뉴 바(VB6 모양) 마우스·글자 ─────────────────────────────────
    Private Function Vb6ItemAt(pt As Point) As Vb6MenuItem
        For Each it In vb6Items
            If it.Rect.Width >= 8 AndAlso it.Rect.Contains(pt) Then Return it
        Next
        Return Nothing
    End Function

    Private Sub Vb6MouseMove(sender As Object, e As MouseEventArgs)
        Dim bar = TryCast(sender, Control)
        If bar Is Nothing Then Return
        Dim hit = Vb6ItemAt(e.Location)
        bar.Cursor = If(hit Is Nothing, Cursors.Default, Cursors.Hand)
        If hit IsNot vb6Hover Then
            vb6Hover = hit
            bar.Invalidate()
        End If
    End Sub

    ' 누른 항목의 폼을 열고, 기록 이름(RecName — 비면 글자, "-"이면 기록 안 함)을 최근 목록에 남긴다.
    Private Sub Vb6MouseClick(sender As Object, e As MouseEventArgs)
        If e.Button <> MouseButtons.Left Then Return
        Dim it = Vb6ItemAt(e.Location)
        If it Is Nothing OrElse it.Action Is Nothing Then Return
        Try
            it.Action.Invoke()
            Dim rec As String = If(it.RecName = "", it.Text.Replace(vbLf, " "), it.RecName)
            If rec <> "-" Then RecordRecent(rec)
        Catch
        End Try
    End Sub

    ' 항목 글자: 가운데 정렬, 큰 카드(bt)는 큰 글자색, 노란 항목은 강조색, 링크는 올려놓으면 링크색.
    ' 단계 번호가 있으면 왼쪽 위에 번호 동그라미를 붙인다.
    Private Sub DrawVb6Text(g As Graphics, it As Vb6MenuItem, r As Rectangle, p As Vb6Pal, hot As Boolean)
        Dim big As Boolean = (it.Shape = "bt")
        Dim col As Color = If(it.Yellow, p.TxtAccent, p.TxtMain)
        If big AndAlso p.BigTxt.A > 0 Then col = If(it.Yellow AndAlso p.BigAccent.A > 0, p.BigAccent, p.BigTxt)
        If it.Shape = "lk" AndAlso hot Then col = p.LinkAccent
        Dim textRect As Rectangle = r
        If it.Shape = "ar" Then textRect = New Rectangle(r.X, r.Y, CInt(r.Width * 0.7), r.Height)
        Using f As Font = MF(If(big, 10.5F, 9.5F), True)
            TextRenderer.DrawText(g, it.Text.Replace(vbLf, Environment.NewLine), f, textRect, col,
                                  TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.WordBreak)
        End Using
        If it.Step > 0 AndAlso p.StepBg.A > 0 Then
            Dim badge As New Rectangle(r.X - 4, r.Y - 4, 18, 18)
            Using b As New SolidBrush(p.StepBg)
                g.FillEllipse(b, badge)
            End Using
            Using f As Font = MF(7.5F, True)
                TextRenderer.DrawText(g, CStr(it.Step), f, badge, p.StepTxt,
                                      TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            End Using
        End If
    End Sub

    ' ── 점검 사항 ────────────────────────────────────────────────────────────
    ' 점검 줄 누름: 갈래에 맞는 창을 연다(줄 오른쪽 안내 글과 같은 차림).
    Private Sub 알림열기(갈래 As String, 상세 As String)
        Select Case 갈래
            Case "행사비교과" : PrettyBox(If(상세 = "", "행사와 비교과가 같은 시간에 겹쳤습니다.", 상세), "어디가 겹쳤는지")
            Case "겹침" : LaunchForm(Of ScheduleCheckForm)()
            Case "약속" : LaunchForm(Of GradePromiseForm)()
            Case Else : LaunchForm(Of YearTimetableForm)()
        End Select
    End Sub

    ' 예외를 error.log 에 한 줄로 남긴다.
    Private Sub 예외기록(where As String, ex As Exception, detail As String)
        Try
            IO.File.AppendAllText(IO.Path.Combine(Application.StartupPath, "error.log"),
                DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " [Home." & where & "] " & ex.Message & " (" & detail & ")" & Environment.NewLine)
        Catch
        End Try
    End Sub

    ' ── 공지 카드 / 내 오류보고 칸 / 공지 첨부의 도우미 ─────────────────────
    Partial Friend NotInheritable Class BottomLinePainter
        Public Owner As HomeForm

        Public Sub New(other As BottomLinePainter)
            If other IsNot Nothing Then Owner = other.Owner
        End Sub

        ' 카드 밑줄(좌우 16px 띄움)
        Friend Sub PaintBottomLine(s As Object, e As PaintEventArgs)
            Using linePen As New Pen(Color.FromArgb(240, 244, 248))
                e.Graphics.DrawLine(linePen, 16, Container.Height - 1, Container.Width - 16, Container.Height - 1)
            End Using
        End Sub
    End Class

    Friend NotInheritable Class LinkPositioner
        Public Owner As HomeForm
        Public Panel As System.Windows.Forms.Panel
        Public Link As LinkLabel

        Public Sub New(other As LinkPositioner)
            If other IsNot Nothing Then Owner = other.Owner
        End Sub

        ' "전체 보기" 링크를 칸 오른쪽 끝(16px 안)에 두되 제목과 겹치지 않게 100px 밖으로는 안 간다.
        Friend Sub HandleLayoutResize(s As Object, e As EventArgs)
            Link.Location = New Point(Math.Max(100, Panel.Width - Link.Width - 16), 14)
        End Sub
    End Class

    Friend NotInheritable Class ReportDetailOpener
        Public Positioner As LinkPositioner
        Public Report As MyReportsForm.내보고항목

        Public Sub New(other As ReportDetailOpener)
            If other IsNot Nothing Then Positioner = other.Positioner
        End Sub

        ' 줄 누름: 그 보고의 답글 창. 답글을 보냈으면 내 오류보고 칸을 다시 읽는다.
        Friend Sub HandleClick(s As Object, e As EventArgs)
            Try
                Using dlg As New MyReportDetailForm(Report)
                    dlg.ShowDialog(Positioner.Owner)
                    If dlg.Changed Then Positioner.Owner.RefreshMyReports()
                End Using
            Catch
            End Try
        End Sub
    End Class

    Friend NotInheritable Class AttachmentInfo
        Public TransferName As String
    End Class

    Friend NotInheritable Class AttachmentDownloadContext
        Public Context As AttachmentInfo
        Public ProgressForm As EduTransferProgressForm

        Friend Sub OnProgress(received As Long, total As Long)
            ProgressForm.보고(Context.TransferName, 1, 1, received, total)
        End Sub

        Friend Function IsCancelled() As Boolean
            Return ProgressForm.취소됨
        End Function
    End Class

End Class

''' <summary>
''' 홈 사이드바 "평가"·"교무수첩": 시작화면 타일과 같은 바깥 프로그램을 그 학년도로 연다.
''' </summary>
Friend Module Msg
    ' 평가(수행성적): 새것(Suhaeng2027.exe)을 찾고, 없으면 옛것(su<연도>exe.exe)
    Public Sub KeyMsg(연도 As String)
        If Services.PreviewGate.준비중("교육평가") Then Return
        Dim base As String = AppSettings.GetBasePath()
        열기("수행평가", IO.Path.Combine(base, "Suhaeng2027.exe"), IO.Path.Combine(base, "수행성적2027", "Suhaeng2027.exe"),
             IO.Path.Combine(base, "su" & 연도 & "exe.exe"))
    End Sub

    ' 교무수첩: 교무수첩경로가 고르는 실행 파일
    Public Sub DevInquiry(연도 As String)
        If Services.PreviewGate.준비중("교무수첩") Then Return
        열기("교무수첩", 교무수첩경로.실행파일(AppSettings.GetBasePath(), 연도))
    End Sub

    Private Sub 열기(이름 As String, ParamArray 후보 As String())
        For Each p As String In 후보
            If IO.File.Exists(p) Then
                Try
                    Process.Start(New ProcessStartInfo(p) With {.UseShellExecute = True, .WorkingDirectory = IO.Path.GetDirectoryName(p)})
                Catch ex As Exception
                    Utils.EduMsg.Show(이름 & " 실행 오류: " & ex.Message, 이름, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End Try
                Return
            End If
        Next
        Utils.EduMsg.Show(이름 & " 프로그램을 찾을 수 없습니다.", 이름, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
End Module

End Namespace
