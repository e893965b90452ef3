' Shows five card-style buttons for sharing, downloading, exporting and restoring the user's data,
' and runs the chosen action after hiding itself. StyleCards picks each card's colors and shape
' code, and the paint handler reads the shape and glyph color back from the button's Tag. Actions
' that open another form go through 자식열고나는닫기, and in-place actions go through 일하고나는닫기. Both hide
' this form first and close it when the work ends, even if it throws. Export copies the folder
' holding the database into a timestamped folder. Restore replaces either the single database file
' or the whole live folder, saving a copy of the current data first and then restarting the
' application.
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Public Class DataManageForm
    Private ReadOnly basePath As String
    ''' <summary>
    ''' Val returns 0 for non-numeric text, so an unparsable AppSettings.gYear gives a prevYear of
    ''' -1 in the button caption rather than an exception.
    ''' </summary>
    Private ReadOnly prevYear As Integer
    Public Sub New()
        InitializeComponent()
        basePath = AppSettings.GetBasePath()
        prevYear = CInt(Val(AppSettings.gYear)) - 1
        btnYearDown.Text = prevYear & "년 자료다운"
        StyleCards()
    End Sub

    ''' <summary>
    ''' Gives the five action buttons a uniform card look. Text sits at the bottom with 12px of
    ''' padding, which leaves the upper area free for the glyph that PaintShapeGlyph draws.
    ''' </summary>
    Private Sub StyleCards()
        For Each b In New Button() {btnUpload, btnDownload, btnYearDown, btnOut, btnRestore}
            b.Size = New Size(210, 112)
            b.Margin = New Padding(8)
            b.FlatStyle = FlatStyle.Flat
            b.FlatAppearance.BorderSize = 1
            b.Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold)
            b.ForeColor = Color.FromArgb(40, 55, 75)
            b.TextAlign = ContentAlignment.BottomCenter
            b.Padding = New Padding(0, 0, 0, 12)
            b.Cursor = Cursors.Hand
            Dim bg As Color, glyph As Color, shape As String
            CardStyle(b, bg, glyph, shape)
            b.BackColor = bg
            ' The border and hover colors are the card's own background darkened toward black. For
            ' the upload card, Mix((214,234,248), Black, 0.15) gives (182,199,211).
            b.FlatAppearance.BorderColor = Mix(bg, Color.Black, 0.15)
            b.FlatAppearance.MouseOverBackColor = Mix(bg, Color.Black, 0.06)
            ' Packs shape code and glyph color as "shape|argb" for PaintShapeGlyph. An opaque
            ' color's ToArgb is negative; for (52,152,219) the Tag is "tu|-13330213", and CInt
            ' parses that back.
            b.Tag = shape & "|" & glyph.ToArgb
            ' The handler paints on top of the button's normal rendering on every repaint, so the
            ' glyph survives hover and resize.
            AddHandler b.Paint, AddressOf PaintShapeGlyph
        Next
    End Sub

    ''' <summary>
    ''' Outputs are returned through ByRef. Any other button gets white, gray and an empty shape,
    ''' which makes PaintShapeGlyph draw nothing.
    ''' </summary>
    Private Sub CardStyle(b As Button, ByRef bg As Color, ByRef glyph As Color, ByRef shape As String)
        Select Case True
            Case b Is btnUpload
                bg = Color.FromArgb(214, 234, 248) : glyph = Color.FromArgb(52, 152, 219) : shape = "tu"
            Case b Is btnDownload
                bg = Color.FromArgb(213, 245, 227) : glyph = Color.FromArgb(39, 174, 96) : shape = "td"
            Case b Is btnYearDown
                bg = Color.FromArgb(250, 219, 216) : glyph = Color.FromArgb(231, 76, 60) : shape = "td"
            Case b Is btnOut
                bg = Color.FromArgb(252, 243, 207) : glyph = Color.FromArgb(212, 172, 13) : shape = "ci"
            Case b Is btnRestore
                bg = Color.FromArgb(232, 218, 239) : glyph = Color.FromArgb(142, 68, 173) : shape = "ci"
            Case Else
                bg = Color.White : glyph = Color.Gray : shape = ""
        End Select
    End Sub

    ''' <summary>
    ''' Blends linearly from a (t = 0) to b (t = 1) per channel. Each channel is clamped to 0–255,
    ''' so a t outside that range cannot make FromArgb throw. Alpha is dropped, so the result is
    ''' always opaque.
    ''' </summary>
    Private Function Mix(a As Color, b As Color, t As Double) As Color
        Dim r = CInt(a.R + (CInt(b.R) - a.R) * t), g = CInt(a.G + (CInt(b.G) - a.G) * t), bp = CInt(a.B + (CInt(b.B) - a.B) * t)
        Return Color.FromArgb(Math.Max(0, Math.Min(255, r)), Math.Max(0, Math.Min(255, g)), Math.Max(0, Math.Min(255, bp)))
    End Function

    ''' <summary>
    ''' Decodes the Tag written by StyleCards and draws one filled glyph centered horizontally near
    ''' the top of the button.
    ''' </summary>
    Private Sub PaintShapeGlyph(sender As Object, e As PaintEventArgs)
        Dim b = TryCast(sender, Button)
        If b Is Nothing OrElse b.Tag Is Nothing Then Exit Sub
        Dim p = b.Tag.ToString().Split("|"c)
        ' A missing separator or an empty shape code, as CardStyle's fallback produces, exits
        ' before any drawing.
        If p.Length < 2 OrElse p(0) = "" Then Exit Sub
        Dim shape = p(0), glyph = Color.FromArgb(CInt(p(1)))
        Dim g = e.Graphics
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        ' The glyph spans a 52px-high band starting 14px from the top. On a 210px-wide card the
        ' center is x = 105.
        Dim cx = b.Width \ 2, top = 14, H = 52
        Using brush As New SolidBrush(glyph)
            Select Case shape
                Case "tu"
                    ' Up arrow: tip at top, a 52px-wide head down to top+26, then a 22px-wide
                    ' shaft to top+52.
                    g.FillPolygon(brush, {New Point(cx, top), New Point(cx + 26, top + 26), New Point(cx + 11, top + 26),
                                          New Point(cx + 11, top + H), New Point(cx - 11, top + H), New Point(cx - 11, top + 26),
                                          New Point(cx - 26, top + 26)})
                ' Down arrow, the mirror of the up arrow: a 22px shaft from top to top+26, then a
                ' 52px head ending in a point at top+52.
                Case "td"
                    g.FillPolygon(brush, {New Point(cx - 11, top), New Point(cx + 11, top), New Point(cx + 11, top + H - 26),
                                          New Point(cx + 26, top + H - 26), New Point(cx, top + H), New Point(cx - 26, top + H - 26),
                                          New Point(cx - 11, top + H - 26)})
                ' A 68×46 ellipse inset 3px from the top and bottom of the glyph band.
                Case "ci" : g.FillEllipse(brush, cx - 34, top + 3, 68, H - 6)
                Case "sq" : g.FillRectangle(brush, cx - 22, top + 4, 44, 44)
                Case "di" : g.FillPolygon(brush, {New Point(cx, top), New Point(cx + 24, top + 24), New Point(cx, top + 48),
                                                 New Point(cx - 24, top + 24)})
            End Select
        End Using
    End Sub

    ''' <summary>
    ''' If constructing the child form throws, the message appears while this form is still visible,
    ''' because the hide happens only inside 자식열고나는닫기.
    ''' </summary>
    Private Sub btnUpload_Click(sender As Object, e As EventArgs) Handles btnUpload.Click
        Try
            Dim f As New SchoolShareForm()
            자식열고나는닫기(f)
        Catch ex As Exception
            EduMsg.Show("자료 업로드 폼을 열 수 없습니다." & vbCrLf & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnDownload_Click(sender As Object, e As EventArgs) Handles btnDownload.Click
        Try
            Dim f As New DataShareDownloadForm()
            자식열고나는닫기(f)
        Catch ex As Exception
            EduMsg.Show("자료 받기 폼을 열 수 없습니다." & vbCrLf & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a fresh two-item menu on each click. Both items run through 일하고나는닫기, so picking
    ''' either one hides this form and closes it afterwards.
    ''' </summary>
    Private Sub btnOut_Click(sender As Object, e As EventArgs) Handles btnOut.Click
        Dim m As New ContextMenuStrip With {.Font = New Font("맑은 고딕", 10)}
        m.Items.Add("▲  다른위치로 저장 (USB)", Nothing,
                    Sub() 일하고나는닫기(Sub() ExportToOtherLocation()))
        m.Items.Add("▼  다른위치에서 불러오기", Nothing,
                    Sub() 일하고나는닫기(Sub() RestorePreviousData(True)))
        ' Shows the menu just below the button's bottom-left corner.
        m.Show(btnOut, New Point(0, btnOut.Height))
    End Sub

    Private Sub btnRestore_Click(sender As Object, e As EventArgs) Handles btnRestore.Click
        일하고나는닫기(Sub() RestorePreviousData(False))
    End Sub

    ''' <summary>
    ''' Hides this form, shows frm modally, then closes this form whether the dialog returned
    ''' normally or threw. Any exception from ShowDialog still reaches the caller's Catch after the
    ''' close. Errors raised while closing are swallowed.
    ''' </summary>
    Private Sub 자식열고나는닫기(frm As Form)
        Try
            Hide()
            frm.ShowDialog()
        Finally
            Try : Close() : Catch : End Try
        End Try
    End Sub

    ''' <summary>
    ''' Same hide-run-close pattern as 자식열고나는닫기, for actions that use their own dialogs instead of a
    ''' child form.
    ''' </summary>
    Private Sub 일하고나는닫기(일 As Action)
        Try
            Hide()
            일()
        Finally
            Try : Close() : Catch : End Try
        End Try
    End Sub

    Private Sub btnYearDown_Click(sender As Object, e As EventArgs) Handles btnYearDown.Click
        Try
            Dim f As New LastYearDownForm()
            자식열고나는닫기(f)
        Catch ex As Exception
            EduMsg.Show("자료다운 폼을 열 수 없습니다." & vbCrLf & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Close()
    End Sub

    ''' <summary>
    ''' Copies every file under the database's folder, keeping subfolder structure, into a new
    ''' folder inside the location the user picks.
    ''' </summary>
    Private Sub ExportToOtherLocation()
        Dim dbPath = ""
        Try : dbPath = Data.EasyEduDb.DbPath : Catch : End Try
        If String.IsNullOrEmpty(dbPath) OrElse Not IO.File.Exists(dbPath) Then
            EduMsg.Show("내 자료 파일을 찾을 수 없습니다.", "다른위치로 저장", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        Using dlg As New FolderBrowserDialog()
            dlg.Description = "자료를 저장할 위치(USB·외장하드 등)를 선택하세요."
            dlg.ShowNewFolderButton = True
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
            Try
                ' The folder name includes gYear and a minute-resolution timestamp. Two exports in
                ' the same minute reuse the same folder, and overwrite is on.
                Dim target = IO.Path.Combine(dlg.SelectedPath, "이지에듀백업_" & AppSettings.gYear & "_" & DateTime.Now.ToString("yyyyMMdd_HHmm"))
                IO.Directory.CreateDirectory(target)
                Dim dir = IO.Path.GetDirectoryName(dbPath)
                Dim cnt As Integer = 0 : Dim bytes As Long = 0
                ' Each file is copied in its own Try. A locked or unreadable file is skipped
                ' silently and not counted.
                For Each srcFile In IO.Directory.GetFiles(dir, "*", IO.SearchOption.AllDirectories)
                    Try
                        Dim rel = srcFile.Substring(dir.Length).TrimStart(IO.Path.DirectorySeparatorChar)
                        ' The trailing separator means only files inside DB백업 are skipped, keeping
                        ' automatic and pre-restore snapshots out of the export.
                        If rel.StartsWith("DB백업" & IO.Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase) Then Continue For
                        Dim ext = IO.Path.GetExtension(srcFile).ToLowerInvariant()
                        ' Skips lock, temp and journal files. GetExtension of "x.db-journal" is
                        ' ".db-journal", which the EndsWith test catches.
                        If ext = ".ldb" OrElse ext = ".tmp" OrElse ext.EndsWith("-journal") Then Continue For
                        Dim dst = IO.Path.Combine(target, rel)
                        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(dst))
                        IO.File.Copy(srcFile, dst, True)
                        cnt += 1 : bytes += New IO.FileInfo(dst).Length
                    Catch
                    End Try
                Next
                ' If every copy failed or was skipped, the database file alone is copied. An error
                ' here is not swallowed and goes to the outer Catch.
                If cnt = 0 Then
                    Dim dst = IO.Path.Combine(target, IO.Path.GetFileName(dbPath))
                    IO.File.Copy(dbPath, dst, True)
                    cnt = 1 : bytes = New IO.FileInfo(dst).Length
                End If
                ' The reported size is the sum of the destination file lengths. For example,
                ' 5,242,880 bytes shows as 5.0MB.
                Dim mb As Double = bytes / (1024.0 * 1024.0)
                EduMsg.Show(String.Format("자료 {0}개를 저장했습니다({1:0.0}MB)." & vbCrLf & _
                                          "교무수첩·수행성적 자료까지 이 폴더 하나에 담겼습니다.", cnt, mb),
                            "다른위치로 저장", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Opens the new folder in Explorer. Failure to launch is ignored because the data
                ' is already saved.
                Try : Process.Start("explorer.exe", target) : Catch : End Try
            Catch ex As Exception
                EduMsg.Show("저장 중 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Restores a whole backup folder over the live data folder. It validates the choice, saves a
    ''' copy of current files, copies every backup file in, and then restarts the application.
    ''' </summary>
    Private Sub 폴더통째복원(title As String)
        Dim dbPath = ""
        Try : dbPath = Data.EasyEduDb.DbPath : Catch : End Try
        If String.IsNullOrEmpty(dbPath) Then Return
        Dim live = IO.Path.GetDirectoryName(dbPath), backupDir = ""

        Using dlg As New FolderBrowserDialog()
            dlg.Description = "되돌릴 백업 폴더(이지에듀백업_…)를 고르세요."
            dlg.ShowNewFolderButton = False
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
            backupDir = dlg.SelectedPath
        End Using
        ' Refuses the live folder itself. Paths are normalized and trailing backslashes trimmed,
        ' so "C:\x\" and "C:\x" compare equal regardless of case.
        If String.Equals(IO.Path.GetFullPath(backupDir).TrimEnd("\"c),
                         IO.Path.GetFullPath(live).TrimEnd("\"c), StringComparison.OrdinalIgnoreCase) Then
            EduMsg.Show("지금 쓰고 있는 자료 폴더입니다. 백업 폴더를 고르세요.", title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        Dim files As String() = Nothing
        Try
            files = IO.Directory.GetFiles(backupDir, "*", IO.SearchOption.AllDirectories)
        Catch ex As Exception
            EduMsg.Show("이 폴더를 읽을 수 없습니다." & vbCrLf & ex.Message, title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End Try
        ' The folder is accepted only if it contains at least one .db or .mdb file somewhere
        ' beneath it.
        Dim dbCount As Integer = 0
        For Each f In files
            Dim n = IO.Path.GetFileName(f).ToLowerInvariant()
            If n.EndsWith(".db") OrElse n.EndsWith(".mdb") Then dbCount += 1
        Next
        If files.Length = 0 OrElse dbCount = 0 Then
            EduMsg.Show("이 폴더에 이지에듀 자료가 없습니다." & vbCrLf & "「이지에듀백업_…」 폴더를 고르세요.", title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        ' The newest write time among all backup files is shown in the confirmation, so the user
        ' can judge how recent the backup is.
        Dim newest As DateTime = DateTime.MinValue
        For Each f In files
            Dim t = New IO.FileInfo(f).LastWriteTime
            If t > newest Then newest = t
        Next

        If EduMsg.Show(String.Format("자료 {0}개({1:M/d HH:mm})를 이 컴퓨터로 되돌립니다." & vbCrLf & _
                                     "지금 자료는 먼저 백업해 둡니다. 끝나면 프로그램을 다시 시작합니다." & vbCrLf & vbCrLf & "계속할까요?",
                                     files.Length, newest),
                      title, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then Return

        Dim copied As Integer = 0, locked As Integer = 0
        Try
            ' The name has second resolution, so a repeated restore gets its own snapshot
            ' folder.
            Dim pre = IO.Path.Combine(live, "DB백업", "복원전_" & DateTime.Now.ToString("yyyyMMdd_HHmmss"))
            ' Only creating the snapshot folder or listing the live files can abort the restore. A
            ' single file that fails to copy into the snapshot is skipped and does not stop it.
            Try
                IO.Directory.CreateDirectory(pre)
                For Each cur In IO.Directory.GetFiles(live, "*", IO.SearchOption.AllDirectories)
                    Dim rel = cur.Substring(live.Length).TrimStart(IO.Path.DirectorySeparatorChar)
                    ' Excludes the DB백업 subtree so each snapshot does not contain earlier
                    ' snapshots and automatic backups.
                    If rel.StartsWith("DB백업" & IO.Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase) Then Continue For
                    Dim dst = IO.Path.Combine(pre, rel)
                    IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(dst))
                    Try : IO.File.Copy(cur, dst, True) : Catch : End Try
                Next
            Catch ex As Exception
                EduMsg.Show("지금 자료를 먼저 백업하지 못해 되돌리기를 멈췄습니다." & vbCrLf & ex.Message, title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End Try
            ' Any failure on a file, not just a lock, is counted as locked. Files already copied
            ' stay in place, so the live folder can end up partly restored.
            For Each src In files
                Try
                    Dim rel = src.Substring(backupDir.Length).TrimStart(IO.Path.DirectorySeparatorChar)
                    Dim dst = IO.Path.Combine(live, rel)
                    IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(dst))
                    IO.File.Copy(src, dst, True)
                    copied += 1
                Catch
                    locked += 1
                End Try
            Next
        Catch ex As Exception
            EduMsg.Show("되돌리지 못했습니다 — 다른 창을 모두 닫고 다시 해 주세요." & vbCrLf & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try
        ' Both the partial and the full outcome are followed by a restart, so the application
        ' reloads whatever was copied. Only the outer Catch returns without restarting.
        If locked > 0 Then
            EduMsg.Show(String.Format("자료 {0}개를 되돌렸습니다. {1}개는 쓰는 중이라 못 바꿨습니다." & vbCrLf & _
                                      "다른 창(교무수첩·수행성적)을 닫고 한 번 더 해 주세요.", copied, locked),
                        title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            EduMsg.Show(String.Format("자료 {0}개를 되돌렸습니다. 적용을 위해 프로그램을 다시 시작합니다.", copied),
                        "완료", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        Application.Restart()
    End Sub

    ''' <summary>
    ''' Single-file restore. fromOther is True from the export menu and False from the restore card,
    ''' which also starts the file dialog in the automatic-backup folder.
    ''' </summary>
    Private Sub RestorePreviousData(Optional fromOther As Boolean = False)
        Dim title As String = If(fromOther, "다른위치에서 불러오기", "이전 자료복원")

        Dim dbPath = ""
        Try : dbPath = Data.EasyEduDb.DbPath : Catch : End Try
        If String.IsNullOrEmpty(dbPath) Then
            EduMsg.Show("내 자료(DB) 경로를 확인할 수 없습니다.", title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        ' Yes hands off to 폴더통째복원 and returns. No falls through to picking a single .db file.
        ' Cancel ends here.
        If fromOther Then
            Dim ch = EduMsg.Show("백업 폴더를 통째로 되돌릴까요?" & vbCrLf & _
                                 "[예] 이지에듀백업_… 폴더 고르기 (교무수첩·수행성적 자료까지 함께)" & vbCrLf & _
                                 "[아니오] 자료 파일(.db) 하나만 고르기", title, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            If ch = DialogResult.Cancel Then Return
            If ch = DialogResult.Yes Then 폴더통째복원(title) : Return
        End If

        Using dlg As New OpenFileDialog()
            dlg.Title = If(fromOther, "불러올 자료 파일 선택 (USB·외장 이지에듀백업 폴더)", "복원할 자료 파일 선택 (USB 백업 또는 자동 백업)")
            dlg.Filter = "이지에듀 자료 파일 (*.db)|*.db"
            If Not fromOther Then
                Try
                    Dim bd = Data.EasyEduDb.GetBackupDir()
                    If IO.Directory.Exists(bd) Then dlg.InitialDirectory = bd
                Catch
                End Try
            End If

            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return

            Dim src = dlg.FileName
            ' Blocks choosing the live database file itself; comparison uses full paths and
            ' ignores case.
            If String.Equals(IO.Path.GetFullPath(src), IO.Path.GetFullPath(dbPath), StringComparison.OrdinalIgnoreCase) Then
                EduMsg.Show("지금 사용 중인 자료 파일입니다. 백업 파일을 선택하세요.", title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            Dim fi As New IO.FileInfo(src)
            ' A zero-length or missing file is rejected before anything is overwritten.
            If Not fi.Exists OrElse fi.Length = 0 Then
                EduMsg.Show("선택한 파일이 비어 있거나 읽을 수 없습니다.", title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If

            If EduMsg.Show(String.Format("{0:M/d HH:mm} 백업으로 되돌리고 프로그램을 다시 시작합니다. 계속할까요?", fi.LastWriteTime),
                           title, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then Return

            Try
                ' When a live database exists, an empty return from BackupDatabase is treated as
                ' failure and stops the restore before the overwrite. When no live file exists,
                ' the copy goes ahead without a backup.
                If IO.File.Exists(dbPath) Then
                    If Data.EasyEduDb.BackupDatabase() = "" Then
                        EduMsg.Show("복원을 멈췄습니다 — 다른 창을 모두 닫고 다시 해 주세요.", "복원 중단", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return
                    End If
                End If
                ' Overwrites the live database in place. Restart follows only if this copy
                ' succeeds; otherwise the Catch shows a generic message without the exception
                ' text.
                IO.File.Copy(src, dbPath, True)
                EduMsg.Show("복원했습니다. 적용을 위해 프로그램을 다시 시작합니다.", "완료", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Application.Restart()
            Catch ex As Exception
                EduMsg.Show("복원하지 못했습니다 — 다른 창을 모두 닫고 다시 해 주세요.", "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using
    End Sub
End Class
End Namespace
