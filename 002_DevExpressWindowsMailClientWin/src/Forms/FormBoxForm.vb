' Shows shared forms fetched from a server alongside forms kept in the local database, and lets
' the user preview and export, edit or delete the selected one. 목록채우기 fetches the server list into
' the cached _서버목록 table. 목록그리기 redraws the list view from that cache plus the local box, so
' toggling the filter never calls the server again. Each row's Tag records its source and id as
' "srv:id", "srv:id:mine" or "box:id", and 고른양식 and the delete handler parse it back. On first
' show, local forms with no server number may be uploaded once, guarded by a registry flag.
Imports DevExpress.WindowsMailClient.Win.Utils
Imports Microsoft.Win32
Imports System.IO
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Forms
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.Output
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
''' <summary>양식 보관함 — "선생님들이 만든 양식"(서버)과 이 컴퓨터의 양식함.
''' 누구나 자기 학교 자료로 그리고 싶은 양식으로 뽑습니다.
''' </summary>
Public Class FormBoxForm
    ''' <summary>
    ''' Last preview window opened by btnPick_Click; it is closed before a new one opens, so only
    ''' one preview stays up.
    ''' </summary>
    Private _pv As OutputPreviewForm = Nothing
    ' 서버 목록 원본(캐시) — 열 때 한 번 받아 두고, 필터(내가 만든 것만)·로컬 합류는 여기서 그립니다.
    Private _서버목록 As DataTable = Nothing

    Private Sub FormBoxForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Column order must match the order of SubItems added in 목록그리기: name, kind, author,
        ' region, school, download count, upload time.
        Me.lvShare.Columns.Add("이름", 340)
        Me.lvShare.Columns.Add("갈래", 90)
        Me.lvShare.Columns.Add("만든 분", 120)
        Me.lvShare.Columns.Add("시도", 90)
        Me.lvShare.Columns.Add("학교", 180)
        Me.lvShare.Columns.Add("받은횟수", 90)
        Me.lvShare.Columns.Add("올린 날", 140)
        목록채우기()
    End Sub

    ' 화면이 다 뜬 뒤 한 번 — 이 컴퓨터에만 있던 양식을 서버로 옮기는 권유(양식의 단일화)
    Private Sub FormBoxForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        로컬이관묻기()
    End Sub

    ' 새로 고침 — 목록을 서버에서 다시 받습니다
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        목록채우기()
    End Sub

    ' "내가 만든 것만" 누를 때 — 서버에서 다시 받지 않고, 가진 목록을 그대로 거릅니다
    Private Sub chkMine_CheckedChanged(sender As Object, e As EventArgs) Handles chkMine.CheckedChanged
        목록그리기()
    End Sub

    ' 서버에서 목록을 받아 옵니다 — 열거나 새로 고칠 때만 (선생님들이 만든 양식)
    Private Sub 목록채우기()
        ' The cursor is restored in Finally whether or not the fetch throws.
        Me.Cursor = Cursors.WaitCursor
        Try
            _서버목록 = EduApiClient.FormShareList("", False)   ' 전체를 받아 두고 — 필터는 그 뒤
        Finally
            Me.Cursor = Cursors.Default
        End Try
        ' A Nothing result means the server was not reached, so the offline label shows and the
        ' list then holds only local forms.
        lblOffline.Visible = (_서버목록 Is Nothing)
        목록그리기()
    End Sub

    ' 가진 목록(서버 + 이 컴퓨터 양식함)을 — "내가 만든 것만"에 맞춰 그림(서버에 안 가고)
    Private Sub 목록그리기()
        Try
            ' EndUpdate sits in Finally so drawing always resumes, even if building a row throws.
            lvShare.BeginUpdate()
            lvShare.Items.Clear()
            ' 서버 목록 먼저
            Dim 서버번호들 As New HashSet(Of Integer)
            ' Server ids collected in the set are used below to skip local rows already uploaded;
            ' region, school and login id are read once per redraw for the mine test.
            Dim 내시도 As String = ChatWebApi.MySido()
            Dim 내학교 As String = ChatWebApi.MySchoolName()
            Dim 내아이디 As String = ChatWebApi.MyLoginId()
            If _서버목록 IsNot Nothing Then
                For Each r As DataRow In _서버목록.Rows
                    Dim no As Integer = Convert.ToInt32(r("id"))
                    서버번호들.Add(no)
                    ' 내가 만든 것 — 같은 시도·학교이고, 작성자 아이디가 로그인 아이디와 같거나 비어 있으면
                    Dim 내것 As Boolean = (r("sido").ToString() = 내시도 AndAlso r("school").ToString() = 내학교) AndAlso
                                          ((If(내아이디, "") = "" OrElse r("user").ToString() = 내아이디) OrElse r("user").ToString() = "")
                    ' Example: with region and school matching, a row with an empty user counts as
                    ' mine even when a login id is set, while a row from another school never
                    ' does; ids of filtered-out rows are already in the set above.
                    If chkMine.Checked AndAlso Not 내것 Then Continue For
                    Dim it As New ListViewItem(r("name").ToString())
                    it.SubItems.Add(r("kind").ToString())
                    it.SubItems.Add(r("user").ToString())
                    it.SubItems.Add(r("sido").ToString())
                    it.SubItems.Add(r("school").ToString())
                    it.SubItems.Add(r("down").ToString())
                    it.SubItems.Add(r("time").ToString())
                    ' The ":mine" suffix is what btnDelete_Click checks before allowing a server
                    ' delete, e.g. id 42 of my own gives "srv:42:mine".
                    it.Tag = "srv:" & no & If(내것, ":mine", "")
                    lvShare.Items.Add(it)
                Next
            End If
            ' 이 컴퓨터의 양식함 뒤에 붙임
            Try
                ' Local forms are appended after the server rows; any failure reading the local
                ' box is swallowed so the server rows still show.
                Dim dt As DataTable = EasyEduDb.List양식함
                For Each r As DataRow In dt.Rows
                    Dim sv As Integer = 0
                    ' An empty or non-numeric server number leaves sv at 0, meaning not uploaded.
                    Try : sv = Convert.ToInt32(r("서버번호")) : Catch : End Try
                    If sv > 0 AndAlso 서버번호들.Contains(sv) Then Continue For  ' 이미 서버 목록에 있음
                    Dim it2 As New ListViewItem(r("이름").ToString())
                    it2.SubItems.Add(r("갈래").ToString())
                    ' Local rows show "나" as author and leave region and download count blank so
                    ' the columns still line up.
                    it2.SubItems.Add("나")
                    it2.SubItems.Add("")
                    it2.SubItems.Add("이 컴퓨터")
                    it2.SubItems.Add("")
                    it2.SubItems.Add(r("만든날").ToString())
                    ' The local id is kept as "box:id" for 고른양식 and the delete handler.
                    it2.Tag = "box:" & r("id").ToString()
                    it2.ForeColor = System.Drawing.Color.FromArgb(70, 90, 115)
                    lvShare.Items.Add(it2)
                Next
            Catch
            End Try
        Finally
            lvShare.EndUpdate()
        End Try
    End Sub

    ' 한 번 묻기 — 예전에 이 컴퓨터에만 보관해 온 양식이 있으면, 서버로 옮길지(단일화)
    Private Sub 로컬이관묻기()
        ' Any registry, database or network error silently abandons the prompt.
        Try
            ' CreateSubKey opens the key or creates it if absent, so reading and writing the flag
            ' need no separate existence check.
            Using 키 = Registry.CurrentUser.CreateSubKey(AppSettings.RegRoot)
                ' A stored "1" means the question was already settled, so it is asked at most once
                ' per user.
                If CStr(키.GetValue("양식함이관물음", "")) = "1" Then Return
                If _서버목록 Is Nothing Then Return   ' 서버에 닿지 않았으면 — 다음에
                Dim 빠진들 As New List(Of Integer)
                Dim dt As DataTable = EasyEduDb.List양식함
                For Each r As DataRow In dt.Rows
                    Dim sv As Integer = 0
                    Try : sv = Convert.ToInt32(r("서버번호")) : Catch : End Try
                    If sv = 0 Then 빠진들.Add(Convert.ToInt32(r("id")))  ' 서버 번호 없음 — 아직 안 올라간 것
                Next
                ' With nothing pending the flag is set at once, so later opens skip the scan.
                If 빠진들.Count = 0 Then
                    키.SetValue("양식함이관물음", "1") : Return
                End If
                Dim 답 = EduMsg.Show(Me, "예전에 이 컴퓨터에만 보관한 양식이 " & 빠진들.Count & "개 있습니다." & vbCrLf &
                    "「선생님들이 만든 양식」 목록에도 올릴까요?" & vbCrLf &
                    "(이 컴퓨터의 원본은 그대로 둡니다)", Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                키.SetValue("양식함이관물음", "1")   ' — 예든 아니오든 다시 묻지 않음
                ' The flag was written before this check, so answering No also suppresses future
                ' prompts.
                If 답 <> DialogResult.Yes Then Return
                Dim 올린수 As Integer = 0
                For Each 번호 In 빠진들
                    Try
                        Dim 본문 As String = EasyEduDb.Get양식함(번호)
                        ' Forms with an empty body are skipped and not counted.
                        If 본문 = "" Then Continue For
                        ' 갈래·표제 — 양식함에서 그대로
                        Dim 표제 As String = "내 양식", 갈래 As String = "자유"
                        ' Title and kind come from the same table snapshot read above; the
                        ' defaults stay if the id is not found.
                        For Each r As DataRow In dt.Rows
                            If Convert.ToInt32(r("id")) = 번호 Then 표제 = r("이름").ToString() : 갈래 = r("갈래").ToString() : Exit For
                        Next
                        ' Only a positive returned id counts as success; it is written back as the
                        ' local row's server number, so the next redraw hides that local row as a
                        ' duplicate.
                        Dim nv = EduApiClient.FormShareSave(표제, "", 갈래, 본문)
                        If nv.HasValue AndAlso nv.Value > 0 Then
                            EasyEduDb.Set양식함서버번호(번호, nv.Value)
                            올린수 += 1
                        End If
                    Catch
                    End Try
                Next
                ' The list is refetched only when at least one upload succeeded, so the new server
                ' rows appear.
                If 올린수 > 0 Then 목록채우기()
            End Using
        Catch
        End Try
    End Sub

    ' 고른 항목의 (본문, 표제, 갈래) — 서버 것도, 이 컴퓨터 것도. 서버는 받아 옵니다.
    Private Function 고른양식() As Tuple(Of String, String, String)
        ' Returns Nothing when nothing is selected or the body is empty; both callers treat
        ' Nothing as no selection.
        If lvShare.SelectedItems.Count = 0 Then Return Nothing
        Dim it = lvShare.SelectedItems(0)
        Dim tg As String = CStr(it.Tag)
        If tg.StartsWith("srv:") Then
            ' The id is the second colon-separated field, with or without the ":mine" suffix.
            Dim no As Integer = Integer.Parse(tg.Split(":"c)(1))
            Me.Cursor = Cursors.WaitCursor
            Try
                Dim rr = EduApiClient.FormShareGet(no)
                If rr Is Nothing OrElse If(rr.Item1, "") = "" Then Return Nothing
                ' The title falls back to the list text when the server title is empty; the kind
                ' always comes from the list's second column.
                Return Tuple.Create(rr.Item1, If(If(rr.Item2, "") = "", it.Text, rr.Item2), it.SubItems(1).Text)
            Finally
                Me.Cursor = Cursors.Default
            End Try
        Else
            ' Any tag not starting with "srv:" is "box:id", read from the local box.
            Dim bid As Integer = Integer.Parse(tg.Split(":"c)(1))
            Dim m As String = EasyEduDb.Get양식함(bid)
            If m = "" Then Return Nothing
            Return Tuple.Create(m, it.Text, it.SubItems(1).Text)
        End If
    End Function

    ' 이 양식으로 뽑기 — 내 학교 자료로 채워 미리 보기 (창 + 인쇄 + 저장)
    Private Sub btnPick_Click(sender As Object, e As EventArgs) Handles btnPick.Click
        Dim 양식틀 = 고른양식()
        If 양식틀 Is Nothing Then
            EduMsg.Show(Me, "먼저 목록에서 양식을 고르십시오.", Text) : Exit Sub
        End If
        Dim FormContent As String = 양식틀.Item1
        Dim FormTitle As String = 양식틀.Item2
        ' Grade and class are captured once, so the preview and every later export use the same
        ' values.
        Dim Grade As Integer = AppSettings.gHaknyun
        Dim ClassNum As Integer = AppSettings.gBan

        ' The body is rebuilt inside each export callback below rather than reusing this preview
        ' document.
        Dim 문서 = FormSlotFiller.Build(FormContent, Grade, ClassNum, "1학기")
        If 문서 Is Nothing Then
            EduMsg.Show(Me, "이 양식을 그리지 못했습니다(틀이 손상됐을 수 있습니다).", Text) : Exit Sub
        End If

        Dim 미리파일 As String = Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp",
                                             "양식보관함_미리보기.html")
        ' Every preview overwrites the same temp file; an empty path from Write means writing
        ' failed and the handler stops.
        If DocModelHtml.Write(문서, FormTitle, 미리파일) = "" Then Exit Sub

        Try
            ' The previous preview is closed first; errors while closing it are ignored.
            If _pv IsNot Nothing AndAlso Not _pv.IsDisposed Then _pv.Close()
        Catch
        End Try
        Dim pv As New OutputPreviewForm()
        pv.Setup(FormTitle, 미리파일, "")
        pv.GalleryKind = If(양식틀.Item3 = "자유", "", 양식틀.Item3)   ' 저장 시 갈래를 헤아립니다(자유 → 비움)
        ' 저장 — 고른 양식을 내 학교 자료로 다시 채워 한글·워드 파일로 만듭니다.
        pv.MakeHwp = Function(tag) As String
                         Dim m = FormSlotFiller.Build(FormContent, Grade, ClassNum, "1학기")
                         If m Is Nothing Then Return ""
                         ' A timestamp down to the second keeps repeated saves of the same title
                         ' from overwriting each other.
                         Dim p As String = Path.Combine(AppSettings.GetBasePath(), "한글출력자료",
                             파일이름(FormTitle) & "(" & DateTime.Now.ToString("yyyy-MM-dd-HHmmss") & ").hwpx")
                         Dim 완 = HwpxWriter.Write(m, p)
                         If 완 <> "" Then
                             Try
                                 ' Opening the finished file is best effort; the path is returned
                                 ' either way.
                                 Process.Start(완)
                             Catch
                             End Try
                         End If
                         Return 완
                     End Function
        pv.MakeDocx = Function(tag) As String
                          Dim m = FormSlotFiller.Build(FormContent, Grade, ClassNum, "1학기")
                          If m Is Nothing Then Return ""
                          Dim p As String = Path.Combine(AppSettings.GetBasePath(), "한글출력자료",
                              파일이름(FormTitle) & "(" & DateTime.Now.ToString("yyyy-MM-dd-HHmmss") & ").docx")
                          ' Unlike the hwpx callback, the docx file is not opened after writing.
                          Return DocxWriter.Write(m, p)
                      End Function
        pv.Show(Me)
        _pv = pv
    End Sub

    ''' <summary>
    ''' Replaces each invalid file-name character with "_" and falls back to "양식" for Nothing or
    ''' blank input, e.g. "a/b" becomes "a_b".
    ''' </summary>
    Private Shared Function 파일이름(s As String) As String
        Dim 원 As String = If(s, "양식")
        For Each c In Path.GetInvalidFileNameChars() : 원 = 원.Replace(c, "_"c) : Next
        Return If(원.Trim() = "", "양식", 원.Trim())
    End Function

    ' 가져와서 고치기 — 양식 디자이너를 엽니다
    Private Sub btnEdit_Click(sender As Object, e As EventArgs) Handles btnEdit.Click
        ' The designer gets the fetched body and title, for server forms by anyone as well as
        ' local ones.
        Dim 양 = 고른양식()
        If 양 Is Nothing Then
            EduMsg.Show(Me, "먼저 목록에서 양식을 고르십시오.", Text) : Exit Sub
        End If
        Dim dg As New AiFormForm(양.Item1, 양.Item2)   ' 실은 본문(서버면 서버가 보낸 것)을 실음
        dg.Show(Me)
    End Sub

    ' 삭제 — 내 양식함의 것은 바로, 서버에 오른 것은 내가 만든 것만(서버에서 내림)
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        If lvShare.SelectedItems.Count = 0 Then Exit Sub
        Dim it = lvShare.SelectedItems(0)
        Dim tg As String = CStr(it.Tag)
        ' A local delete only redraws from the cached server list; it does not refetch.
        If tg.StartsWith("box:") Then
            If EduMsg.Show(Me, "「" & it.Text & "」을(를) 지우시겠습니까?", Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub
            Try
                EasyEduDb.Delete양식함(Integer.Parse(tg.Split(":"c)(1)))
                목록그리기()
            Catch ex As Exception
                EduMsg.Show(Me, "지우지 못했습니다: " & ex.Message, Text)
            End Try
        ElseIf tg.EndsWith(":mine") Then   ' 내가 만든 서버 양식
            If EduMsg.Show(Me, "「" & it.Text & "」을(를) 목록에서 내리시겠습니까?", Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub
            Dim no As Integer = Integer.Parse(tg.Split(":"c)(1))
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Only a returned True counts as removed; Nothing or False shows the failure
                ' message.
                Dim ok = EduApiClient.FormShareDelete(no)
                If ok.HasValue AndAlso ok.Value Then
                    ' 이 컴퓨터의 양식함에 올라가 있던 것이면, 묶임도 풉니다(내리면 묶인 곳이 없으니).
                    Try
                        Dim dt As DataTable = EasyEduDb.List양식함
                        For Each r As DataRow In dt.Rows
                            Dim sv As Integer = 0
                            Try : sv = Convert.ToInt32(r("서버번호")) : Catch : End Try
                            ' Every local row linked to the removed server id is reset to 0, so it
                            ' shows again as a local-only row after the refetch.
                            If sv = no Then EasyEduDb.Set양식함서버번호(Convert.ToInt32(r("id")), 0)
                        Next
                    Catch
                    End Try
                    목록채우기()
                Else
                    EduMsg.Show(Me, "내리지 못했습니다. 내가 만든 양식이 맞는지 확인해 주세요.", Text)
                End If
            Finally
                Me.Cursor = Cursors.Default
            End Try
        Else
            ' Server rows without ":mine" cannot be deleted here.
            EduMsg.Show(Me, "내가 만든 양식만 지울 수 있습니다.", Text)
        End If
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Close()
    End Sub
End Class
End Namespace
