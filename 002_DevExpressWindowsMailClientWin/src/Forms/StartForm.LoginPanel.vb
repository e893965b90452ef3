Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.IO
Imports System.Text
Imports Microsoft.Win32
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Class StartForm
    Inherits EduXtraForm

    ' 비번존재 조회 캐시/중복방지 — 학반별 "비번칸 보여줘야" 여부(-1/0/1).

    Private Sub cmbHakban_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbHakban.SelectedIndexChanged
        ' isLoadingCombo is raised while the selection is being restored below, so the
        ' programmatic change returns here at once instead of running the whole handler again.
        If isLoadingCombo Then Return
        Dim hakbanId As String = TryCast(cmbHakban.SelectedItem, String)
        If hakbanId Is Nothing OrElse hakbanId = "" Then Return
        Dim grade As Integer = 0
        Dim classNo As Integer = 0
        Dim isGradeClass As Boolean = False
        ' An ID splits as a grade-class only when it has exactly two dash parts that both parse to
        ' integers of 1 or more. For example "3-2" gives grade 3, class 2, but "전-x" fails on its
        ' first part and is looked up by ID instead.
        Dim parts As String() = hakbanId.Split("-"c)
        If parts.Length = 2 AndAlso Integer.TryParse(parts(0), grade) AndAlso Integer.TryParse(parts(1), classNo) AndAlso grade >= 1 AndAlso classNo >= 1 Then isGradeClass = True
        Dim row As DataRow = Nothing
        ' Lookup failures are swallowed. The row then stays Nothing, the teacher stays "", and
        ' grade and class keep their parsed or zero values.
        Try
            If isGradeClass Then
                row = LanleNixDb.Get학반(grade, classNo)
            Else
                row = LanleNixDb.Get학반ById(hakbanId)
            End If
        Catch
        End Try
        Dim teacher As String = ""
        If row IsNot Nothing Then
            teacher = SafeStr(row("교사명"))
            ' For ID-looked-up rows, grade and class come from the row. ToInt turns a missing or
            ' unparsable cell into 0, which the range check below then replaces.
            If Not isGradeClass Then
                grade = ToInt(row("학년"))
                classNo = ToInt(row("반"))
            End If
        End If
        ' Any grade outside 1 to 8 becomes 7 for "전-" IDs and 8 otherwise. For example a "비-" ID
        ' with no row goes from 0 to 8. classNo is not corrected and can stay 0.
        If grade < 1 OrElse grade > 8 Then grade = If(hakbanId.StartsWith("전-"), 7, 8)
        ' Only grade-class and "전-" IDs pass through 정본검사. A non-empty message rejects the choice
        ' before any setting is written.
        If isGradeClass OrElse hakbanId.StartsWith("전-") Then
            Dim checkMsg As String = 정본검사(hakbanId)
            If checkMsg <> "" Then
                EduMsg.Show(checkMsg, "로그인", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Reverts to the last accepted ID with the guard raised, and Finally lowers it
                ' even if setting SelectedIndex throws. If the old text is not in the list, the
                ' index is -1 and the combo keeps the rejected item, but nothing is saved.
                isLoadingCombo = True
                Try
                    Dim idx As Integer = cmbHakban.Items.IndexOf(If(lastHakbanText, ""))
                    If idx >= 0 Then cmbHakban.SelectedIndex = idx
                Finally
                    isLoadingCombo = False
                End Try
                Return
            End If
        End If
        ' The globals are set before the DB writes. Because DB failures are swallowed, the globals
        ' and the registry still take the new values when SetSetting fails.
        AppSettings.gHaknyun = grade
        AppSettings.gBan = classNo
        AppSettings.gTeacher = teacher
        Try
            LanleNixDb.SetSetting("현재학년", grade.ToString())
            LanleNixDb.SetSetting("현재반", classNo.ToString())
            LanleNixDb.SetSetting("교사명", teacher)
            LanleNixDb.SetSetting("현재학반아이디", hakbanId)
        Catch
        End Try
        WriteIdentityRegistry()
        ' Recorded only after all writes, so a later rejection can restore this ID.
        lastHakbanText = hakbanId
        ' The teacher name is shown only for grade-class IDs. Every other kind clears the label.
        UpdateTeacherLabel(If(isGradeClass, teacher, ""))
        ' A new class must be verified again. Dropping its cached entry makes UpdatePassUI show
        ' the default state and fetch the status afresh.
        passVerified = False
        InvalidatePassCache()
        UpdatePassUI()
    End Sub

    ''' <summary>
    ''' Removes only the entry for the ID now selected in the combo. Callers therefore run it after
    ''' the selection or the password has changed.
    ''' </summary>
    Private Sub InvalidatePassCache()
        Try
            Dim id As String = 현재학반ID()
            If id <> "" AndAlso passExistsCache.ContainsKey(id) Then passExistsCache.Remove(id)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' A non-empty "구분" column in the class row takes priority. Otherwise the kind is derived from
    ''' the ID's shape, and an empty selection counts as "담임".
    ''' </summary>
    Private Function 현재구분() As String
        Dim id As String = 현재학반ID()
        If id = "" Then
            Return "담임"
        Else
            Try
                Dim row As DataRow = LanleNixDb.Get학반ById(id)
                If row IsNot Nothing AndAlso row.Table.Columns.Contains("구분") Then
                    Dim kind As String = SafeStr(row("구분"))
                    If kind <> "" Then Return kind
                End If
            Catch
            End Try
            ' The bracket test comes first, so an ID like "전-x[y]" is classed "교직원", not "전담".
            If id.Contains("[") AndAlso id.EndsWith("]") Then
                Return "교직원"
            ElseIf id.StartsWith("전-") Then
                Return "전담"
            ElseIf id.StartsWith("비-") Then
                Return "비교과"
            Else
                Return "담임"
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns "" when nothing is selected or the item is not a String, and trims the item
    ''' otherwise. The cache and the registry are keyed by this trimmed value.
    ''' </summary>
    Private Function 현재학반ID() As String
        Dim item As String = TryCast(cmbHakban.SelectedItem, String)
        If item Is Nothing Then
            Return ""
        Else
            Return item.Trim()
        End If
    End Function

    ''' <summary>
    ''' School, year, a fixed marker and the class ID are concatenated, so each saved password is
    ''' kept separately per school, year and class.
    ''' </summary>
    Private Function PassRegKey(id As String) As String
        Return AppSettings.gSchool & AppSettings.gYear & "passtext_E" & id
    End Function

    ''' <summary>
    ''' An absent key and any exception both yield "", so callers cannot tell a missing value from a
    ''' failed read.
    ''' </summary>
    Private Function ReadReg(name As String) As String
        Try
            Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(RegPath)
                If key IsNot Nothing Then Return SafeStr(key.GetValue(name))
            End Using
        Catch
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' The core takes -1 to hide the password row, 0 to show it prefilled, or 1 to show it with any
    ''' saved password. LANLENIX_PASSDEMO is checked before LANLENIX_NOPASS, so it wins when both
    ''' are "1". An uncached ID shows state 0 at once while the real status is fetched in the
    ''' background.
    ''' </summary>
    Private Sub UpdatePassUI()
        If sideCollapsed Then Return
        If Environment.GetEnvironmentVariable("LANLENIX_PASSDEMO") = "1" Then
            UpdatePassUICore(1)
        ElseIf Environment.GetEnvironmentVariable("LANLENIX_NOPASS") = "1" Then
            UpdatePassUICore(0)
        Else
            Dim id As String = 현재학반ID()
            If id = "" Then
                UpdatePassUICore(-1)
            Else
                Dim cached As Integer
                If passExistsCache.TryGetValue(id, cached) Then
                    UpdatePassUICore(cached)
                Else
                    UpdatePassUICore(0)
                    RefreshPassExistsAsync(id)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only one fetch runs at a time. A request made while one is running is dropped, not queued.
    ''' When the running fetch finishes, ApplyFetchResult calls back into the password UI, which
    ''' requests the still-uncached selected ID again.
    ''' </summary>
    Private Sub RefreshPassExistsAsync(id As String)
        Dim checker As New PassExistsChecker()
        checker.OwnerForm = Me
        checker.ClassId = id
        If passUiFetching Then Return
        passUiFetching = True
        ' Runs WebPassExists on the thread pool. FetchPassExists marshals the result back with
        ' BeginInvoke, and that is where the fetching flag is cleared.
        Task.Run(New Action(AddressOf checker.FetchPassExists))
    End Sub

    ''' <summary>
    ''' The base tops are captured on the first call only, and values below zero mean they are not
    ''' yet captured. ex of 0 or more shows the password row, and a negative ex hides it.
    ''' </summary>
    Private Sub UpdatePassUICore(ex As Integer)
        If sideCollapsed Then Return
        If baseRegisterTop < 0 Then baseRegisterTop = btnRegister.Top
        If baseRegisterPassTop < 0 Then baseRegisterPassTop = btnPass.Top
        Dim id As String = 현재학반ID()
        If ex >= 0 Then
            lblPassCap.Visible = True
            txtPass.Visible = True
            chkSavePass.Visible = True
            lblShowPass.Visible = False
            lblChangePass.Visible = False
            lblFindPass.Visible = False
            btnPass.Visible = False
            txtPass.PasswordChar = "●"c
            비번칸표시 = True
            headerPanel.Invalidate()
            ' Compared case-insensitively with "True", which matches what
            ' chkSavePass_CheckedChanged writes. Setting Checked here can raise that handler,
            ' which writes the same value back.
            Dim saveFlag As Boolean = String.Equals(ReadReg("LoginpassSaveFlag_E"), "True", StringComparison.OrdinalIgnoreCase)
            chkSavePass.Checked = saveFlag
            Dim savedPass As String = ReadPassReg(PassRegKey(id))
            ' State 0 always fills "1111". State 1 uses the saved password only while the save
            ' flag is on, and otherwise leaves the box empty.
            If ex = 0 Then
                txtPass.Text = "1111"
            Else
                txtPass.Text = If(saveFlag, savedPass, "")
            End If
        Else
            lblPassCap.Visible = False
            txtPass.Visible = False
            chkSavePass.Visible = False
            lblShowPass.Visible = False
            lblChangePass.Visible = False
            lblFindPass.Visible = False
            비번칸표시 = False
            btnPass.Visible = False
            txtPass.Text = ""
        End If
        ' The layout is rerun because the register button's extra offset depends on whether the
        ' password row is shown.
        LayoutLoginGroup()
    End Sub

    ''' <summary>
    ''' These controls are moved together as one block by LayoutLoginGroup, which also keys their
    ''' design positions by these instances.
    ''' </summary>
    Private Function LoginGroupCtrls() As Control()
        Return New Control() {lblTitle, lblTeacher, lblSchool, lblHakbanCap, cmbHakban, lblTeacherName, lblPassCap, txtPass, chkSavePass, btnPass, btnRegister}
    End Function

    Private Function 현재학반교사명() As String
        Try
            Dim id As String = SafeStr(TryCast(cmbHakban.SelectedItem, String))
            If id = "" OrElse id.StartsWith("전-") OrElse id.StartsWith("비-") OrElse id.Contains("[") Then Return ""
            Dim row As DataRow = LanleNixDb.Get학반ById(id)
            If row IsNot Nothing Then Return SafeStr(row("교사명"))
        Catch
        End Try
        Return ""
    End Function

    Private Sub UpdateTeacherLabel(nm As String)
        Try
            lblTeacherName.Text = If(nm, "").Trim()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The design tops are recorded once, on the first call, and every later call starts from them.
    ''' Offsets therefore never accumulate across calls.
    ''' </summary>
    Private Sub LayoutLoginGroup()
        If _designTops Is Nothing Then
            _designTops = New Dictionary(Of Control, Integer)()
            For Each ctrl As Control In LoginGroupCtrls()
                _designTops(ctrl) = ctrl.Top
            Next
        End If
        ' When the password row is shown, only btnRegister moves down 56 px, which can also grow
        ' the group's height.
        Dim registerShift As Integer = If(비번칸표시, 56, 0)
        Dim minTop As Integer = Integer.MaxValue
        Dim maxBottom As Integer = Integer.MinValue
        For Each ctrl As Control In LoginGroupCtrls()
            Dim top As Integer = _designTops(ctrl) + If(ctrl Is btnRegister, registerShift, 0)
            If top < minTop Then minTop = top
            If top + ctrl.Height > maxBottom Then maxBottom = top + ctrl.Height
        Next
        Dim groupHeight As Integer = maxBottom - minTop
        ' The group's top is set at 30% of the free vertical space, with at least 30 px. For
        ' example a 300 px group in a 700 px header gives (700 - 300) * 0.3 = 120, while a 400 px
        ' header gives 30 and clamps to 30.
        Dim newTop As Integer = Math.Max(30, CInt((headerPanel.Height - groupHeight) * 0.3))
        Dim offset As Integer = newTop - minTop
        For Each ctrl As Control In LoginGroupCtrls()
            ctrl.Top = _designTops(ctrl) + If(ctrl Is btnRegister, registerShift, 0) + offset
        Next
        headerPanel.Invalidate()
    End Sub

    ''' <summary>
    ''' Runs on both user clicks and programmatic sets, so the registry always follows the checkbox.
    ''' </summary>
    Private Sub chkSavePass_CheckedChanged(sender As Object, e As EventArgs) Handles chkSavePass.CheckedChanged
        WriteReg("LoginpassSaveFlag_E", If(chkSavePass.Checked, "True", "False"))
    End Sub

    ''' <summary>
    ''' Enter launches the "curri" module. SuppressKeyPress keeps the key from reaching the text
    ''' box.
    ''' </summary>
    Private Sub txtPass_KeyDown(sender As Object, e As KeyEventArgs) Handles txtPass.KeyDown
        If e.KeyCode = Keys.Return Then
            e.Handled = True
            e.SuppressKeyPress = True
            LaunchModule("curri")
        End If
    End Sub

    ''' <summary>
    ''' The eye spans the 30 px at txtPass's right edge on the caption row. The find and change
    ''' areas share the checkbox row: find covers -122 to -64 and change covers -58 to the edge,
    ''' leaving a 6 px gap.
    ''' </summary>
    Private Function EyeRect() As Rectangle
        Return New Rectangle(txtPass.Right - 30, lblPassCap.Top + 4, 30, 24)
    End Function

    Private Function FindRect() As Rectangle
        Return New Rectangle(txtPass.Right - 122, chkSavePass.Top, 58, chkSavePass.Height)
    End Function

    Private Function ChangeRect() As Rectangle
        Return New Rectangle(txtPass.Right - 58, chkSavePass.Top, 58, chkSavePass.Height)
    End Function

    ''' <summary>
    ''' The eye is tested first. PasswordChar toggles between "●" and ChrW(0), and ChrW(0) shows
    ''' plain text. Only the eye area, grown by 4 px, is repainted.
    ''' </summary>
    Private Sub HandleIconClick(loc As Point)
        If EyeRect().Contains(loc) Then
            txtPass.PasswordChar = If(txtPass.PasswordChar = ChrW(0), "●"c, ChrW(0))
            headerPanel.Invalidate(Rectangle.Inflate(EyeRect(), 4, 4))
        ElseIf FindRect().Contains(loc) Then
            lblFindPass_Click(Me, EventArgs.Empty)
        ElseIf ChangeRect().Contains(loc) Then
            lblChangePass_Click(Me, EventArgs.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Does nothing while the password row is hidden. tipRect holds the area whose tip is showing,
    ''' with Empty meaning none. The tip is shown again only when the pointer enters a different
    ''' area, not on every move inside one.
    ''' </summary>
    Private Sub headerPanel_MouseMove(sender As Object, e As MouseEventArgs) Handles headerPanel.MouseMove
        If Not 비번칸표시 Then Return
        Dim tipText As String = ""
        Dim area As Rectangle = Rectangle.Empty
        If EyeRect().Contains(e.Location) Then
            tipText = "비밀번호 보기 / 숨기기"
            area = EyeRect()
        ElseIf FindRect().Contains(e.Location) Then
            tipText = "비밀번호 잊었을 때(메일 확인 → 지우면 1111)"
            area = FindRect()
        ElseIf ChangeRect().Contains(e.Location) Then
            tipText = "비밀번호 변경"
            area = ChangeRect()
        End If
        If tipText = "" Then
            If tipRect <> Rectangle.Empty Then
                iconTip.Hide(headerPanel)
                tipRect = Rectangle.Empty
            End If
            headerPanel.Cursor = Cursors.Default
        ElseIf area <> tipRect Then
            iconTip.Show(tipText, headerPanel, area.Left - 6, area.Bottom + 3)
            tipRect = area
            headerPanel.Cursor = Cursors.Hand
        End If
    End Sub

    ''' <summary>
    ''' The eye is centred 11 px left of the right edge. Two Béziers form the upper and lower lids
    ''' 18 px wide. When crossed is set, a slash runs from the lower-left to the upper-right of that
    ''' lid box.
    ''' </summary>
    Private Sub DrawEye(g As Graphics, b As Rectangle, crossed As Boolean)
        g.SmoothingMode = SmoothingMode.AntiAlias
        Dim col As Color = Color.FromArgb(236, 247, 255)
        Dim cx As Single = b.Right - 11.0F
        Dim cy As Single = b.Top + b.Height / 2.0F
        Using pen As New Pen(col, 1.8F)
            pen.StartCap = LineCap.Round
            pen.EndCap = LineCap.Round
            g.DrawBezier(pen, cx - 9.0F, cy, cx - 4.0F, cy - 6.5F, cx + 4.0F, cy - 6.5F, cx + 9.0F, cy)
            g.DrawBezier(pen, cx + 9.0F, cy, cx + 4.0F, cy + 6.5F, cx - 4.0F, cy + 6.5F, cx - 9.0F, cy)
            Using pupilBrush As New SolidBrush(col)
                g.FillEllipse(pupilBrush, cx - 2.8F, cy - 2.8F, 5.6F, 5.6F)
            End Using
            Using glintBrush As New SolidBrush(Color.FromArgb(40, 118, 182))
                g.FillEllipse(glintBrush, cx - 0.4F, cy - 1.6F, 2.0F, 2.0F)
            End Using
            If crossed Then g.DrawLine(pen, cx - 9.0F, cy + 6.5F, cx + 9.0F, cy - 6.5F)
        End Using
    End Sub

    ''' <summary>
    ''' Emphasized links use a 9.5 pt font and a lighter colour, versus 8.5 pt. The text is centred
    ''' both ways in b.
    ''' </summary>
    Private Sub DrawActionLink(g As Graphics, b As Rectangle, text As String, Optional emphasize As Boolean = False)
        g.SmoothingMode = SmoothingMode.AntiAlias
        g.TextRenderingHint = TextRenderingHint.AntiAliasGridFit
        Dim size As Single = If(emphasize, 9.5F, 8.5F)
        Dim col As Color = If(emphasize, Color.FromArgb(240, 249, 255), Color.FromArgb(210, 232, 248))
        Using linkFont As New Font("맑은 고딕", size, FontStyle.Underline)
            Using brush As New SolidBrush(col)
                Dim fmt As New StringFormat() With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                g.DrawString(text, linkFont, brush, New RectangleF(b.X, b.Y, b.Width, b.Height), fmt)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Draws at fixed offsets from b's top-left: a 9 px lens at (4,4) and a handle from (12,12) to
    ''' (17,17).
    ''' </summary>
    Private Sub DrawMagnifier(g As Graphics, b As Rectangle)
        g.SmoothingMode = SmoothingMode.AntiAlias
        Dim col As Color = Color.FromArgb(222, 238, 250)
        Using pen As New Pen(col, 1.8F)
            pen.StartCap = LineCap.Round
            pen.EndCap = LineCap.Round
            g.DrawEllipse(pen, b.Left + 4, b.Top + 4, 9, 9)
            g.DrawLine(pen, b.Left + 12, b.Top + 12, b.Left + 17, b.Top + 17)
        End Using
    End Sub

    ''' <summary>
    ''' Draws a diagonal shaft, a filled tip triangle at its upper-right end, and a short base
    ''' stroke, all at fixed offsets from b.
    ''' </summary>
    Private Sub DrawPencil(g As Graphics, b As Rectangle)
        g.SmoothingMode = SmoothingMode.AntiAlias
        Dim col As Color = Color.FromArgb(222, 238, 250)
        Using bodyPen As New Pen(col, 2.2F)
            bodyPen.StartCap = LineCap.Round
            bodyPen.EndCap = LineCap.Round
            g.DrawLine(bodyPen, b.Left + 5, b.Top + 16, b.Left + 13, b.Top + 8)
        End Using
        Using tipBrush As New SolidBrush(col)
            g.FillPolygon(tipBrush, New PointF() {New PointF(b.Left + 13, b.Top + 8), New PointF(b.Left + 17, b.Top + 4), New PointF(b.Left + 16, b.Top + 9)})
        End Using
        Using basePen As New Pen(col, 1.8F)
            basePen.StartCap = LineCap.Round
            basePen.EndCap = LineCap.Round
            g.DrawLine(basePen, b.Left + 4, b.Top + 17, b.Left + 8, b.Top + 17)
        End Using
    End Sub

    ''' <summary>
    ''' 웹전역주입 runs first so the dialog sees the Module_App globals. 이지에듀비번존재여부 is True only for an
    ''' exact result of 1, so a failed lookup (-1) reads as no password.
    ''' </summary>
    Private Sub lblChangePass_Click(sender As Object, e As EventArgs) Handles lblChangePass.Click
        Try
            웹전역주입()
            Module_App.학반아이디 = 현재학반ID()
            Module_App.이지에듀비번존재여부 = (WebPassExists(Module_App.학반아이디) = 1)
            Module_App.비번변경출발 = "user"
            Dim passForm As New Form_PassFrm2()
            ' Outside 관리자메뉴대상, the lower panel is hidden and the dialog shrinks by its height.
            If Not 관리자메뉴대상() Then
                passForm.Panel_Low.Visible = False
                passForm.Height -= passForm.Panel_Low.Height
            End If
            If isDarkMode Then LanleNixDesign.ApplyDarkToDialog(passForm)
            passForm.ShowDialog(Me)
        Catch ex As Exception
            EduMsg.Show("비번변경 화면 오류: " & ex.Message, "알림", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        ' Runs after the dialog closes or errors, so the password state is always fetched again.
        passVerified = False
        InvalidatePassCache()
        UpdatePassUI()
    End Sub

    ''' <summary>
    ''' Same flow as the change dialog, but it opens in find mode and does not set 이지에듀비번존재여부.
    ''' </summary>
    Private Sub lblFindPass_Click(sender As Object, e As EventArgs) Handles lblFindPass.Click
        Try
            웹전역주입()
            Module_App.학반아이디 = 현재학반ID()
            Module_App.비번변경출발 = "user"
            Dim passForm As New Form_PassFrm2()
            passForm.찾기로열기 = True
            If Not 관리자메뉴대상() Then
                passForm.Panel_Low.Visible = False
                passForm.Height -= passForm.Panel_Low.Height
            End If
            If isDarkMode Then LanleNixDesign.ApplyDarkToDialog(passForm)
            passForm.ShowDialog(Me)
        Catch ex As Exception
            EduMsg.Show("비번찾기 화면 오류: " & ex.Message, "알림", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        passVerified = False
        InvalidatePassCache()
        UpdatePassUI()
    End Sub

    Private Sub lblHome_Click(sender As Object, e As EventArgs) Handles lblHome.Click
        Try
            ' UseShellExecute opens the address with the default browser. Failures are shown to
            ' the user, not thrown.
            Process.Start(New ProcessStartInfo("http://www.school-homepage.example") With {.UseShellExecute = True})
        Catch ex As Exception
            EduMsg.Show("홈페이지 열기 오류: " & ex.Message, "알림", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Function 관리자메뉴대상() As Boolean
        Return 학교약칭() = "소망사랑" OrElse Module_App.관리자모드
    End Function

    ''' <summary>
    ''' Calls Module_App.Init, then fills the region, school short name, year and server address
    ''' read by the password dialogs and the 구서버 queries.
    ''' </summary>
    Private Sub 웹전역주입()
        Module_App.Init()
        Module_App.시도명 = AppSettings.gCity
        Module_App.학교명 = 학교약칭()
        Module_App.적용년도 = AppSettings.gYear
        Module_App.Dburl = "http://pass-server.example/"
    End Sub

    Private Function EzAccExists(학반아이디 As String) As Integer
        Return EzAccountClient.Exists(학반아이디)
    End Function

    Private Function EzAccVerify(학반아이디 As String, 입력 As String) As Boolean
        Return EzAccountClient.Verify(학반아이디, 입력)
    End Function

    ''' <summary>
    ''' Callers treat 1 as an existing password and a negative value as a failed lookup.
    ''' </summary>
    Private Function WebPassExists(학반아이디 As String) As Integer
        Return EzAccExists(학반아이디)
    End Function

    ''' <summary>
    ''' Doubles single quotes and maps Nothing to "". For example "O'Neil" becomes "O''Neil".
    ''' </summary>
    Private Function SqlText(value As String) As String
        Return If(value, "").Replace("'", "''")
    End Function

    ''' <summary>
    ''' Counts rows for this region, school (with "초등학교" appended), year and ID that have a
    ''' non-empty KPASS. A Nothing result or an exception gives -1, and an unparsable count gives 0.
    ''' </summary>
    Private Function WebPassExists_구서버(학반아이디 As String) As Integer
        Try
            웹전역주입()
            Dim db As New Class_Data()
            Dim sql As String = "Select Count(KID) From N_PASS_NEW Where KSIDO = '" & SqlText(Module_App.시도명) & "' and KSCHOOL = '" & SqlText(Module_App.학교명) & "초등학교' And KYEAR = '" & SqlText(Module_App.적용년도) & "' And KID = '" & SqlText(학반아이디) & "' And KPASS <> ''"
            Dim result As String = db.ExecuteCountRaw(sql)
            db.Close()
            If result Is Nothing Then Return -1
            Dim count As Integer = 0
            Integer.TryParse(result.Trim(), count)
            Return count
        Catch ex As Exception
            LogErr("WebPassExists", ex)
            Return -1
        End Try
    End Function

    Private Function WebPassVerify(학반아이디 As String, 입력 As String) As Boolean
        Return EzAccVerify(학반아이디, 입력)
    End Function

    ''' <summary>
    ''' Each matching row is decrypted in turn and the last one read is compared with the input. A
    ''' failed read or an exception returns False.
    ''' </summary>
    Private Function WebPassVerify_구서버(학반아이디 As String, 입력 As String) As Boolean
        Try
            웹전역주입()
            Dim db As New Class_Data()
            Dim sql As String = "Select KPASS From N_PASS_NEW Where KSIDO = '" & SqlText(Module_App.시도명) & "' and KSCHOOL = '" & SqlText(Module_App.학교명) & "초등학교' And KYEAR = '" & SqlText(Module_App.적용년도) & "' And KID = '" & SqlText(학반아이디) & "'"
            If Not db.ExecuteRead(sql) Then
                db.Close()
                Return False
            End If
            Dim stored As String = ""
            While db.ReadNext()
                stored = Module_App.DecryptData(db.Read(0))
            End While
            db.Close()
            Return stored = 입력
        Catch ex As Exception
            LogErr("WebPassVerify", ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Upserts the fixed test password for ID "1-1": it updates when a row already exists and
    ''' inserts otherwise. It then checks existence, the correct password and a wrong one through
    ''' WebPassExists and WebPassVerify.
    ''' </summary>
    Private Sub RunPassTest()
        Dim report As New StringBuilder()
        Try
            웹전역주입()
            Dim kid As String = "1-1"
            ' The school suffix is already included here, so the queries below use school as it
            ' is.
            Dim school As String = Module_App.학교명 & "초등학교"
            Dim city As String = Module_App.시도명
            Dim applyYear As String = Module_App.적용년도
            Dim encPass As String = Module_App.EncryptData("1234")
            report.AppendLine("대상: " & city & " " & school & " " & applyYear & " KID=" & kid & "  (테이블: N_PASS_NEW)")
            Dim db As New Class_Data()
            ' The inner Finally closes the connection even when the count or the write throws.
            ' That exception is then recorded in the report by the outer Catch.
            Try
            Dim count As Integer = db.ExecuteCount("Select Count(KID) From N_PASS_NEW Where KSIDO = '" & SqlText(city) & "' and KSCHOOL = '" & SqlText(school) & "' And KYEAR = '" & SqlText(applyYear) & "' And KID = '" & SqlText(kid) & "'")
            If count > 0 Then
                db.Execute("Update N_PASS_NEW Set KPASS = '" & SqlText(encPass) & "' Where KSIDO = '" & SqlText(city) & "' and KSCHOOL = '" & SqlText(school) & "' And KYEAR = '" & SqlText(applyYear) & "' And KID = '" & SqlText(kid) & "'")
                report.AppendLine("→ 기존 1-1 KPASS를 '1234'로 갱신")
            Else
                db.Execute("Insert into N_PASS_NEW (KSIDO, KSCHOOL, KID, KYEAR, KPASS, KGROUP, KBIGO) Values ('" & SqlText(city) & "', '" & SqlText(school) & "', '" & SqlText(kid) & "', '" & SqlText(applyYear) & "', '" & SqlText(encPass) & "', '1학년', '검증시연')")
                report.AppendLine("→ 1-1 KPASS '1234' 신규 등록")
            End If
            Finally
                db.Close()
            End Try
            report.AppendLine("")
            report.AppendLine("[검증 결과]")
            report.AppendLine("비번 존재확인(WebPassExists): " & CStr(WebPassExists(kid)) & "  (>0 = 비번 있음)")
            report.AppendLine("맞는 비번 '1234' → " & CStr(WebPassVerify(kid, "1234")) & "  (True여야 정상=통과)")
            report.AppendLine("틀린 비번 '9999' → " & CStr(WebPassVerify(kid, "9999")) & "  (False여야 정상=차단)")
        Catch ex As Exception
            report.AppendLine("오류: " & ex.Message)
        End Try
        ' The report is written whether the test passed or failed. A failure to write it is
        ' ignored.
        Try
            File.WriteAllText(Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "passtest.txt"), report.ToString(), Encoding.UTF8)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Appends one timestamped line tagged "300." plus the location. Logging errors are swallowed
    ''' so they never replace the original failure.
    ''' </summary>
    Private Sub LogErr([where] As String, ex As Exception)
        Try
            File.AppendAllText(Path.Combine(Application.StartupPath, "error.log"), DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " [300." & [where] & "] " & ex.Message & Environment.NewLine)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Nothing, DBNull and unparsable text all give 0. For example " 12 " gives 12, while "3반"
    ''' gives 0.
    ''' </summary>
    Private Function ToInt(o As Object) As Integer
        Dim value As Integer = 0
        If o IsNot Nothing AndAlso o IsNot DBNull.Value Then Integer.TryParse(o.ToString().Trim(), value)
        Return value
    End Function

    Private Sub 시험로그(msg As String)
        ' Trace lines are written only when LANLENIX_TEST_REGISTER is "1". They carry millisecond
        ' timestamps and are appended to one file under tmp.
        If Environment.GetEnvironmentVariable("LANLENIX_TEST_REGISTER") <> "1" Then Return
        Try
            Dim dir As String = Path.Combine(Application.StartupPath, "tmp")
            Directory.CreateDirectory(dir)
            File.AppendAllText(Path.Combine(dir, "register_trace.log"), DateTime.Now.ToString("HH:mm:ss.fff") & "  " & msg & vbCrLf, New UTF8Encoding(True))
        Catch
        End Try
    End Sub

End Class
End Namespace
