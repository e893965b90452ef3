Imports DevExpress.XtraBars.Navigation
Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Utils
Imports Microsoft.Win32

Namespace Forms
Partial Public Class HomeForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Switches the current class and semester. It first asks to close any open menu windows, then
    ''' builds a picker from the class table. Before any global changes, it runs the
    ''' login-permission check and, when the id differs from the current one, the class password
    ''' check. Only after both pass does it write the choice to AppSettings and the settings store
    ''' and rebuild the home screen in place. A cancel or refusal at any step returns with nothing
    ''' changed.
    ''' </summary>
    Private Sub ChangeHakban()
        ' 창을 열어 둔 채로 학반을 바꾸면 열린 창의 학반이 어긋난다.
        ' 열린 창이 하나라도 있으면 먼저 전부 닫게 한다 (승인하지 않으면 변경 취소).
        Dim openTitles As List(Of String) = OpenedFormTitles()
        ' Only visible EduXtraForm windows other than the home form are counted, so a home screen
        ' with no menu windows skips straight to the dialog.
        If openTitles.Count > 0 Then
            If EduMsg.Show("학반·학기를 바꾸려면 열린 창을 모두 닫아야 합니다. 지금 닫을까요?" &
                           Environment.NewLine & "열려 있는 창: " & String.Join(", ", openTitles),
                           "학반·학기 변경", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
                Return
            End If
            ' If the windows could not all be closed, the switch stops here and the current class
            ' stays in effect.
            If Not CloseOpenedForms() Then Return
        End If

        Using dlg As New XtraForm
            dlg.Text = "학반·학기 변경"
            dlg.FormBorderStyle = FormBorderStyle.FixedDialog
            ' A manual start position is required so that the Location computed from
            ' ChipAnchorLocation further down is honoured.
            dlg.StartPosition = FormStartPosition.Manual
            dlg.MaximizeBox = False : dlg.MinimizeBox = False
            dlg.ClientSize = New Size(370, 205) : dlg.Font = MF(10)

            Dim lb1 = Lbl("학년반", MF(11, True), Color.FromArgb(45, 45, 45), ContentAlignment.MiddleLeft)
            lb1.SetBounds(28, 34, 70, 30) : dlg.Controls.Add(lb1)

            Dim cbHakban As New ComboBoxEdit
            ' HideTextEditor makes the box pick-only, so the selection is always one of the added
            ' items and its index can be used to look up the matching row of 목록.
            cbHakban.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
            cbHakban.Font = MF(11)
            cbHakban.SetBounds(112, 30, 226, 34) : dlg.Controls.Add(cbHakban)

            Dim lb2 = Lbl("학  기", MF(11, True), Color.FromArgb(45, 45, 45), ContentAlignment.MiddleLeft)
            lb2.SetBounds(28, 84, 70, 30) : dlg.Controls.Add(lb2)

            Dim cbHakki As New ComboBoxEdit
            cbHakki.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
            cbHakki.Font = MF(11)
            cbHakki.Properties.Items.AddRange(New Object() {"1학기", "2학기"})
            cbHakki.SetBounds(112, 80, 226, 34) : dlg.Controls.Add(cbHakki)

            ' 학반 목록 — DB에서 바로 읽는다 (설정창 경유 없음).
            '  · 담임: "1-1" / 전담: 아이디 그대로 (예: "전-영어").
            '  · 아이디 열로 식별(고유). 비밀번호는 학반 DB가 아닌 서버(ShareGuard)에서 판단.
            Dim 목록 As New List(Of String())   ' {아이디, 학년, 반, 교사명, 구분}
            Try
                ' If reading throws partway, the rows already added stay, and each one is still
                ' paired with its combo item.
                Dim dt As DataTable = Data.EasyEduDb.Get학반목록()
                For Each dr As DataRow In dt.Rows
                    Dim kind As String = "담임"
                    ' The 구분 column is optional. When the column is missing or the cell is blank,
                    ' the row is treated as homeroom.
                    If dt.Columns.Contains("구분") Then
                        Dim gubun As String = RowStr(dr("구분"))
                        If gubun <> "" Then kind = gubun
                    End If
                    ' RowInt returns 0 for blank or non-numeric cells, so such homeroom rows fail
                    ' the grade and class check below and are skipped.
                    Dim 학년 As Integer = RowInt(dr("학년"))
                    Dim 반 As Integer = RowInt(dr("반"))
                    Dim id As String = ""
                    If dt.Columns.Contains("아이디") Then id = RowStr(dr("아이디"))
                    Dim teacher As String = ""
                    If dt.Columns.Contains("교사명") Then teacher = RowStr(dr("교사명"))
                    Dim key As String
                    If kind = "담임" Then
                        ' Homeroom rows need grade and class of at least 1. For example, grade 3
                        ' class 2 becomes key "3-2", while a row with class 0 is dropped.
                        If 학년 < 1 OrElse 반 < 1 Then Continue For
                        key = CStr(학년) & "-" & CStr(반)
                        ' 아이디가 비었으면 학년-반 형태로 보강.
                        If id = "" Then id = key
                    Else
                        ' Non-homeroom rows are shown by their id, so a row without an id has
                        ' nothing to display and is dropped.
                        If id = "" Then Continue For
                        key = id
                    End If
                    목록.Add({id, 학년.ToString(), 반.ToString(), teacher, kind})
                    ' The combo item is added in the same step as its 목록 row, so combo index i
                    ' always points at 목록(i). Every later insertion keeps this pairing, and the
                    ' lookup after the dialog relies on it.
                    cbHakban.Properties.Items.Add(key)
                Next
            Catch
                ' 학반 DB 없음/오류면 빈 목록 그대로.
            End Try
            ' 목록이 비어 있으면 안전장치로 현재 학반 1건 주입.
            If cbHakban.Properties.Items.Count = 0 Then
                ' The fallback row uses the current grade-class text as both its id and its
                ' display text.
                Dim curDef As String = AppSettings.gHaknyun & "-" & AppSettings.gBan
                목록.Add({curDef, AppSettings.gHaknyun.ToString(), AppSettings.gBan.ToString(), If(AppSettings.gTeacher, ""), "담임"})
                cbHakban.Properties.Items.Add(curDef)
            End If
            Try
                ' The visible row count is clamped to between 8 and 26. For example, 3 items give
                ' 8 rows, 12 give 12, and 40 give 26.
                cbHakban.Properties.DropDownRows = Math.Min(Math.Max(cbHakban.Properties.Items.Count, 8), 26)
            Catch
            End Try

            ' The current id is gMyId when set, otherwise "grade-class". It is matched by id
            ' first, then by a homeroom row with the same grade and class.
            Dim curId As String = (If(AppSettings.gMyId, "")).Trim()
            If curId = "" Then curId = AppSettings.gHaknyun & "-" & AppSettings.gBan
            Dim idx As Integer = 목록.FindIndex(Function(a) a(0) = curId)
            If idx < 0 Then idx = 목록.FindIndex(Function(a) a(4) = "담임" AndAlso a(1) = AppSettings.gHaknyun.ToString() AndAlso a(2) = AppSettings.gBan.ToString())
            If idx < 0 Then
                ' 현재 학반을 못 찾은 경우 — 현재 설정을 직접 주입해 선택이 비지 않게 한다.
                Dim ktext As String = If(AppSettings.gTeacherType, "담임")
                If ktext = "" Then ktext = "담임"
                ' For a homeroom entry the combo shows grade-class; for any other type it shows
                ' the id.
                Dim displayText As String = If(ktext = "담임", AppSettings.gHaknyun & "-" & AppSettings.gBan, curId)
                목록.Add({curId, AppSettings.gHaknyun.ToString(), AppSettings.gBan.ToString(), If(AppSettings.gTeacher, ""), ktext})
                cbHakban.Properties.Items.Add(displayText)
                ' The injected pair is the last one added, so its index is Count - 1 in both
                ' lists.
                idx = 목록.Count - 1
            End If
            cbHakban.SelectedIndex = idx
            ' Any stored semester text containing "2" selects the second semester. Everything
            ' else, including an empty value, shows the first.
            cbHakki.SelectedIndex = If(AppSettings.gHakki.Contains("2"), 1, 0)

            Dim btnOk As New SimpleButton With {.Text = "적용"}
            btnOk.SetBounds(100, 142, 106, 42)
            btnOk.Appearance.Font = MF(11, True)
            btnOk.DialogResult = DialogResult.OK : dlg.Controls.Add(btnOk)
            Dim btnCancel As New SimpleButton With {.Text = "취소"}
            btnCancel.SetBounds(218, 142, 106, 42)
            btnCancel.Appearance.Font = MF(11, False)
            btnCancel.DialogResult = DialogResult.Cancel : dlg.Controls.Add(btnCancel)
            ' Enter triggers Apply and Esc triggers Cancel, and each closes the modal dialog with
            ' its own DialogResult.
            dlg.AcceptButton = btnOk : dlg.CancelButton = btnCancel
            dlg.StartPosition = FormStartPosition.Manual
            dlg.Location = ChipAnchorLocation(dlg.Size)

            ' 학반목록 진단 — 다이얼로그를 띄우기 전에 실행 폴더의 hakbantest.log 로 남긴다.
            If Environment.GetEnvironmentVariable("EASYEDU_HAKBANTEST") = "1" Then
                Try
                    Dim items As New List(Of String)
                    For Each o As Object In cbHakban.Properties.Items
                        items.Add(o.ToString())
                    Next
                    IO.File.WriteAllText(
                        IO.Path.Combine(Application.StartupPath, "hakbantest.log"),
                        "원천=사용자등록(학반등록) | " & CStr(items.Count) & "개: " &
                        String.Join(", ", items),
                        System.Text.Encoding.UTF8)
                Catch
                End Try
                ' The Shown handler fires after the dialog is visible and reports the item count
                ' and the current id it captured.
                AddHandler dlg.Shown, Sub()
                                          Try
                                              Dim orig As String = "원천=사용자등록(학반등록)"
                                              Dim cnt As Integer = cbHakban.Properties.Items.Count
                                              MessageBox.Show(
                                                  "학반목록 테스트" & vbCrLf & vbCrLf &
                                                  "원천: " & orig & vbCrLf &
                                                  "개수: " & cnt.ToString() & vbCrLf &
                                                  "현재: " & curId,
                                                  "학반목록(네이티브)", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                          Catch
                                          End Try
                                      End Sub
            End If

            ' Closing or cancelling leaves every setting as it was.
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
            ' Math.Max maps a selection of -1 to the first row, so the lookup never indexes out of
            ' range.
            Dim sel() As String = 목록(Math.Max(0, cbHakban.SelectedIndex))
            Dim targetId As String = sel(0)                       ' 아이디(고유)
            Dim nHaknyun As Integer = 0, nBan As Integer = 0
            Integer.TryParse(sel(1), nHaknyun) : Integer.TryParse(sel(2), nBan)
            Dim nTeacher As String = sel(3)
            Dim nType As String = sel(4)                          ' 담임 / 전담 / 행정실 ...
            ' A grade outside 1–8 is replaced by the entry's type. A specialist id or type gives
            ' 7, homeroom or blank gives 1, and any other type such as 행정실 gives 8.
            If nHaknyun < 1 OrElse nHaknyun > 8 Then nHaknyun = If(targetId.StartsWith("전-") OrElse nType = "전담", 7, If(nType = "" OrElse nType = "담임", 1, 8))
            Dim nHakki As String = If(cbHakki.SelectedIndex = 1, "2학기", "1학기")

            ' This is the same derivation as curId, taken before any global is overwritten, so it
            ' describes the class being left.
            Dim prevId As String = (If(AppSettings.gMyId, "")).Trim()
            If prevId = "" Then prevId = AppSettings.gHaknyun & "-" & AppSettings.gBan

            ' ── 로그인 허용 검사 ─────────────────────────────
            '  · 담임은 학년-반, 전담은 교사명(없으면 아이디)으로 로그인 허용 여부를 확인한다.
            Dim pwErr As String = ""
            Try
                ' The homeroom check applies only to grades 1–6. A specialist is checked by
                ' teacher name, or by id when the name is blank. If the check throws, pwErr stays
                ' empty and the switch continues.
                If (nType = "" OrElse nType = "담임") AndAlso nHaknyun >= 1 AndAlso nHaknyun <= 6 Then
                    pwErr = Services.JeondamAuth.담임로그인검사(nHaknyun, nBan)        ' 담임
                ElseIf nType = "전담" OrElse targetId.StartsWith("전-") Then
                    pwErr = Services.JeondamAuth.로그인검사(If(nTeacher <> "", nTeacher, targetId)) ' 전담 선생님
                End If
            Catch
            End Try
            ' A non-empty message means the login is not allowed.
            If pwErr <> "" Then
                ' 로그인 허용 아님 → 안내 창만 띄우고 없던 일로.
                EduMsg.Show(pwErr, "학반 변경", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            ' 지금 들어가 있는 자리(아이디)와 다른 반으로 바꾸는 경우만 비밀번호를 확인한다.
            If targetId <> prevId Then
                ' Re-selecting the same id skips the password. The comparison is an exact string
                ' match.
                If Not VerifyClassPassword(targetId) Then Return
            End If

            ' ── 검증 통과 → 기본환경 전역을 해당 반으로 교체 ────────────
            ' 아이디(고유) + 번호(학년·반) + 학기. 다른 화면은 AppSettings 의 값을 그대로 쓴다.
            AppSettings.gHaknyun = nHaknyun : AppSettings.gBan = nBan : AppSettings.gHakki = nHakki
            AppSettings.gMyId = targetId
            AppSettings.gTeacherType = If(nType = "", "담임", nType)
            ' A blank teacher name keeps the previous one. A non-blank 교사명 from the class row read
            ' by id takes precedence below.
            If nTeacher <> "" Then AppSettings.gTeacher = nTeacher
            Try
                Dim brow As DataRow = Data.EasyEduDb.Get학반ById(targetId)
                If brow IsNot Nothing Then
                    Dim teTb As String = RowStr(brow("교사명"))
                    If teTb <> "" Then AppSettings.gTeacher = teTb
                End If
            Catch
            End Try
            ' The five settings are saved separately. If saving throws, it is swallowed and the
            ' in-memory globals keep the new class.
            Try
                Data.EasyEduDb.SetSetting("현재학년", nHaknyun.ToString())
                Data.EasyEduDb.SetSetting("현재반", nBan.ToString())
                Data.EasyEduDb.SetSetting("학기", nHakki)
                Data.EasyEduDb.SetSetting("교사명", If(AppSettings.gTeacher, ""))
                Data.EasyEduDb.SetSetting("현재학반아이디", targetId)   ' 고유 식별자 — 담임이면 "1-1" 과 같고 전담이면 "전-영어" 다
            Catch
            End Try
            ' 채팅용 신원도 새 학반으로 전환한다.
            WriteChatIdentity()
            ' The rebuild is queued on the message loop, so it runs after this method and its
            ' Using block finish instead of disposing the home controls mid-call.
            BeginInvoke(New Action(AddressOf RefreshHomeInPlace))
        End Using
    End Sub

    ''' <summary>홈에서 잠깐 열리는 창(설정·진단·선택 화면 등) 제목 — 최근 사용 기록에서 제외한다.</summary>
    Private Shared Function IsNonMenuItem(name As String) As Boolean
        ' Names are compared exactly after trimming. Both reading and recording the recent list
        ' use this to keep these titles out.
        Dim n As String = (If(name, "")).Trim()
        Return n = "학반·학기 변경" OrElse n = "시작화면으로 나가기" OrElse n = "홈화면" OrElse n = "기록 보기" OrElse n = "작업이력 모두 보기" OrElse n = "그 밖의 기능"
    End Function

    ''' <summary>지금 열려 있는 창(메뉴 창) 제목 — 홈화면 자신은 빼고 중복 없이.</summary>
    Private Function OpenedFormTitles() As List(Of String)
        Dim list As New List(Of String)
        Try
            ' If enumerating throws, the titles gathered so far are still returned.
            For Each f As Form In Application.OpenForms
                If f Is Me OrElse f.IsDisposed OrElse Not f.Visible Then Continue For
                If Not TypeOf f Is EduXtraForm Then Continue For
                Dim t As String = (If(f.Text, "")).Trim()
                ' An untitled window is listed by its type name, and repeated titles appear once.
                If t = "" Then t = f.GetType().Name
                If Not list.Contains(t) Then list.Add(t)
            Next
        Catch
        End Try
        Return list
    End Function

    ''' <summary>target 반 비밀번호 확인. 설정이 없으면 통과. 안내문은 서버가 알려 준 상태(처음 비밀번호인지)에 따라 갈린다.</summary>
    Private Function VerifyClassPassword(id As String) As Boolean
        ' An empty id passes without any check.
        id = (If(id, "")).Trim()
        If id = "" Then Return True
        Dim rc As Integer = -1
        Try : rc = Services.ShareGuard.WebPassExists(id) : Catch : End Try
        ' The result of WebPassExists decides the path. A negative value, or an exception, lets
        ' the switch through. Zero and positive values only choose which prompt text is shown.
        If rc < 0 Then Return True ' PC 미등록 등 → 막지 않음
        ' PC에 저장해 둔 비밀번호가 맞으면 묻지 않고 통과 — 판단은 서버가 한다.
        Dim saved As String = ReadSavedClassPass(id)
        ' A stored password that the server accepts skips the prompt entirely.
        If saved <> "" AndAlso Services.ShareGuard.WebPassCheckNoMaster(id, saved) Then Return True
        Dim prompt As String = If(rc = 0,
                                  id & " 의 비밀번호를 입력해 주십시오." & Environment.NewLine & "(처음 비밀번호는 1111 입니다.)",
                                  id & " 은(는) 비밀번호가 걸려 있습니다." & Environment.NewLine & "그 비밀번호를 입력해 주십시오.")
        Using dlg As New 본인확인폼(prompt)
            ' Cancelling, entering nothing, or entering a wrong password returns False, and the
            ' caller then abandons the switch.
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return False
            Dim entered As String = (If(dlg.비번, "")).Trim()
            If entered = "" Then Return False
            If Not Services.ShareGuard.WebPassCheckNoMaster(id, entered) Then
                EduMsg.Show("비밀번호가 맞지 않아 학반을 바꾸지 않았습니다.", "학반·학기 변경", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
        End Using
        Return True
    End Function

    ''' <summary>target 반의 저장된 비밀번호. 저장돼 있으면 본인확인창 없이 통과시키기 위해 PC에서 읽는다.</summary>
    Private Function ReadSavedClassPass(id As String) As String
        Try
            Using k As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\EasyeduInfo\EasyeduTogether")
                If k Is Nothing Then Return ""
                ' The value name joins school, year, a fixed prefix and the id, so stored
                ' passwords are kept per school, year and class. A missing key or value yields "".
                Dim v = k.GetValue(AppSettings.gSchool & AppSettings.gYear & "passtext_E" & id)
                Return If(v Is Nothing, "", v.ToString().Trim())
            End Using
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>창을 새로 띄우지 않고 홈 화면을 제자리에서 다시 그린다 (학반 변경 직후).</summary>
    Private Sub RefreshHomeInPlace()
        Dim repaintOn As Boolean = False
        Try
            ' 그려지는 내내 화면이 흔들리지 않도록, 재구성 전에 리드로우를 끈다.
            If IsHandleCreated Then
                ' WM_SETREDRAW with 0 stops painting during the rebuild. repaintOn records that it
                ' must be turned back on.
                SendMessage(Handle, WM_SETREDRAW, IntPtr.Zero, IntPtr.Zero)
                repaintOn = True
            End If
            SuspendLayout()
            ' LoadContext runs before BuildUI so the new UI reads the class and semester just
            ' written to the globals.
            LoadContext() ' 위에서 반영한 학반/학기를 홈이 다시 참조하도록

            ' These lists refer to controls that are about to be disposed.
            recentCards.Clear() : recentEls.Clear()

            ' 기존 컨트롤을 모두 걷어내고 UI를 새로 만든다.
            Dim oldControls(Controls.Count - 1) As Control
            ' The controls are copied to an array first, because removing items while looping over
            ' Controls itself would change the collection being looped.
            Controls.CopyTo(oldControls, 0)
            For Each oc In oldControls
                Controls.Remove(oc) : oc.Dispose()
            Next
            ' topPanel is cleared so it no longer refers to a disposed control when BuildUI runs.
            topPanel = Nothing
            BuildUI()

            RenderNotices() ' 상단 팻말에 공지사항 표시
            Try
                ' 학반·학기가 바뀌었으니 예전 캐시 대신 지금 기준으로 다시 모은다.
                _점검사항마지막 = Date.MinValue
                챙길것다시모으기()
            Catch
            End Try
        Catch
        Finally
            ' Finally resumes layout and restores redraw even if the rebuild throws.
            ' Invalidate(True) plus Update then repaints the form and all its children at once.
            Try : ResumeLayout(True) : Catch : End Try
            ' 레이아웃이 준비된 뒤에 리드로우를 켜고 전체를 한 번에 다시 그린다.
            If repaintOn Then
                Try
                    SendMessage(Handle, WM_SETREDRAW, New IntPtr(1), IntPtr.Zero)
                    Invalidate(True) : Update()
                Catch
                End Try
            End If
        End Try
        Try
            ' Both async reloads start only after the synchronous rebuild has finished.
            LoadNoticesAsync() ' 최근 공지 비동기로 다시 불러오기
            CheckSharesAsync() ' 공유 상태 비동기로 다시 반영
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Null and DBNull become "", and any other value becomes its trimmed text.
    ''' </summary>
    Private Function RowStr(v As Object) As String
        If v Is Nothing OrElse v Is DBNull.Value Then Return ""
        Return v.ToString().Trim()
    End Function
    Private Function RowInt(v As Object) As Integer
        Dim i As Integer
        ' For example, " 12 " gives 12, while "" or "3반" gives 0.
        If Integer.TryParse(RowStr(v), i) Then Return i
        Return 0
    End Function

    Private Sub SetSvg(el As AccordionControlElement, uri As String)
        Try
            ' A missing image or any failure leaves the element's icon unchanged. Found images are
            ' drawn at 22×22.
            Dim svg = Images.ImageResourceCache.Default.GetSvgImage(uri)
            If svg IsNot Nothing Then
                el.ImageOptions.SvgImage = svg
                el.ImageOptions.SvgImageSize = New Size(22, 22)
            End If
        Catch
        End Try
    End Sub

    Private Sub OnAccClick(sender As Object, e As ElementClickEventArgs)
        Dim el = e.Element
        If el Is Nothing Then Return

        ' This one named group opens its menu form and is recorded under a different title. All
        ' other groups do nothing on click.
        If el.Style = ElementStyle.Group AndAlso el.Text = "학사 / 공휴 / 기타" Then
            Try : LaunchForm(Of HaksaMenuForm)() : RecordRecent("학년초 설정 메뉴") : Catch : End Try
            Return
        End If

        If el.Style <> ElementStyle.Item Then Return
        ' Items without an Action in their Tag are ignored.
        Dim act = TryCast(el.Tag, Action)
        If act Is Nothing Then Return
        Try
            ' The item is recorded as recent only if its action did not throw. The hint is used
            ' when present, otherwise the text.
            act() : RecordRecent(If(String.IsNullOrWhiteSpace(el.Hint), el.Text, el.Hint))
        Catch ex As Exception
            EduMsg.Show("열 수 없습니다: " & 열기오류메시지(ex), "이지에듀", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Shared Function 열기오류메시지(ex As Exception) As String
        Dim root As Exception = ex
        ' TargetInvocationException wrappers are unwrapped to the innermost exception so the user
        ' sees the real message. The full outer exception is still appended to the log with a
        ' timestamp.
        While TypeOf root Is Reflection.TargetInvocationException AndAlso root.InnerException IsNot Nothing
            root = root.InnerException
        End While
        Try
            IO.File.AppendAllText(IO.Path.Combine(Application.StartupPath, "launchform_error.log"),
                DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & vbCrLf & ex.ToString() & vbCrLf & vbCrLf, New System.Text.UTF8Encoding(True))
        Catch
        End Try
        Return root.Message
    End Function

    Private Function ReadRecentRaw() As List(Of String)
        Dim list As New List(Of String)
        Try
            Dim key = Registry.CurrentUser.OpenSubKey(RecentKey)
            If key IsNot Nothing Then
                ' Items is one string of newline-separated "name|date" entries. Blank entries and
                ' non-menu names are dropped.
                Dim raw = TryCast(key.GetValue("Items"), String)
                key.Close()
                If Not String.IsNullOrEmpty(raw) Then
                    For Each ln In raw.Split(New Char() {ChrW(10)})
                        Dim t = ln.Trim()
                        Dim n = t.Split("|"c)(0)
                        If t <> "" AndAlso Not IsNonMenuItem(n) Then list.Add(t)
                    Next
                End If
            End If
        Catch
        End Try
        Return list
    End Function

    Private Function DefaultRecents() As List(Of String)
        ' These seven entries, with empty dates, seed the list when nothing valid is stored.
        Return New List(Of String) From {"학사일정|", "학년행사|", "기본시간표|",
                                            "연간시간표|", "교육과정 편집|", "관련영역 편집|", "진도 / 시수|"}
    End Function

    Private Sub RecordRecent(rawName As String)
        Try
            Dim nm = (If(rawName, "")).Trim()
            If nm = "" Then Return
            If IsNonMenuItem(nm) Then Return

            Dim lines = ReadRecentRaw()
            If lines.Count = 0 Then lines = DefaultRecents()

            ' The list is deduplicated by name and newest first, capped at seven. For example, a
            ' full list holding "기본시간표" third moves it to the top with today's date and stays at
            ' 7. A new name instead pushes the last entry off.
            lines.RemoveAll(Function(s) s.Split("|"c)(0) = nm)
            lines.Insert(0, nm & "|" & DateTime.Now.ToString("yyyy-MM-dd"))
            While lines.Count > 7 : lines.RemoveAt(lines.Count - 1) : End While

            ' CreateSubKey opens or creates the key. The work-history log is written only if
            ' saving succeeds, and every failure is swallowed.
            Dim key = Registry.CurrentUser.CreateSubKey(RecentKey)
            key.SetValue("Items", String.Join(vbLf, lines))
            key.Close()
            LogWorkHistory(nm)
        Catch
        End Try
    End Sub
End Class
End Namespace
