' Runs the start window's load sequence and keeps the tile grid's arrangement on disk. On load, a
' named mutex allows one start window per session: a second copy either takes over through
' 기존시작화면닫고이어받기 or brings the existing window forward and exits. Tile placement is rebuilt from
' start_tiles2.txt by TryRestoreTiles, with ApplyDefaultTileLayout used when the file is absent or
' was deleted as unusable. SaveTilesLayout writes the layout back when a tile is hidden and when
' the form closes. Tiles taken out of view stay in the shared hiddenTiles dictionary, so they
' still appear in the saved file with group index -1.
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports DevExpress.XtraEditors
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Survey
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Models

Namespace Forms
Partial Public Class StartForm
    Inherits EduXtraForm

    ' _singleInstanceMutex: .NET Mutex 객체 유지 (GC 방지)

    ' ── 우클릭 크기 메뉴 ─────────────────────────────────────────

    ' ── 숨긴 타일 관리 ────────────────────────────────────────────

    ' 배치 파일이 없거나 깨진 경우 기본 배치 적용
    ' 기본 타일 배치: Name, 그룹 인덱스(0부터), ItemSize

    Private Sub StartForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Zero opacity and suspended layout keep the form unseen while it is restyled; layout
            ' resumes at the end of Load, and the Shown handler starts the timers.
            Me.Opacity = 0
            Me.SuspendLayout()
        Catch
        End Try
        ' Starts as True so that a failure creating the mutex lets this instance carry on as if it
        ' were the only one.
        Dim createdNew As Boolean = True
        Try
            ' The Local\ prefix scopes the mutex to the current session; createdNew comes back
            ' False when another process there already holds this name.
            _singleInstanceMutex = New System.Threading.Mutex(True, "Local\LanleNix2026_StartForm_Single", createdNew)
        Catch
            createdNew = True
        End Try
        If Not createdNew Then
            Try
                StartupGuard.시작로그("시작화면 뮤텍스 충돌: 재시작으로시작=" & 재시작으로시작)
            Catch
            End Try
            ' A restarted instance that manages to close the old window becomes the owner;
            ' otherwise the old window is brought forward and this one quits.
            If 재시작으로시작 AndAlso 기존시작화면닫고이어받기() Then
                createdNew = True
            Else
                Try
                    기존시작화면앞으로()
                Catch
                End Try
                중복으로종료 = True
                ' Exit is posted so it runs after Load returns; 중복으로종료 makes FormClosing skip
                ' saving, so the duplicate does not overwrite the running window's tiles or
                ' bounds.
                Me.BeginInvoke(New UiCallback(Sub() Application.Exit()))
                Return
            End If
        End If
        ' Setting LANLENIX_CAPTURE=1 keeps the designer size and position instead of the saved
        ' one.
        If Environment.GetEnvironmentVariable("LANLENIX_CAPTURE") <> "1" Then RestoreWindowBounds()
        ApplyCaptionColor()
        RoundLogo()
        lblSub.Visible = False
        Try
            Me.Icon = CreateLogoIcon(32)
        Catch
        End Try
        Me.Text = ""
        logoLbl.Visible = False
        lblTitle.BackColor = Color.Transparent
        lblSub.BackColor = Color.Transparent
        lblVer.BackColor = Color.Transparent
        lblTeacher.BackColor = Color.Transparent
        lblTeacherName.BackColor = Color.Transparent
        lblHakbanCap.BackColor = Color.Transparent
        RoundButtons()
        Dim school As String = If(AppSettings.gSchool, "").Trim()
        ' An empty school name and the bare value "초등학교" are both shown as unregistered.
        If school = "" OrElse school = "초등학교" Then
            lblSchool.Text = "학교 미등록 — 아래 [등록] 버튼으로 등록하세요"
        Else
            lblSchool.Text = school & "  [" & AppSettings.gCity & "]"
        End If
        StartupTimer.Log("00 시작화면", "Load> 창 복원·꾸미기")
        LoadHakbanCombo()
        StartupTimer.Log("00 시작화면", "Load> 학반 콤보")
        UpdateTeacherLabel(현재학반교사명())
        lblVer.Text = AppSettings.MyVerDate
        WriteIdentityRegistry()
        StartupTimer.Log("00 시작화면", "Load> 신분 표시·레지스트리")
        ' Grid metrics and drag rules are set before any tiles are loaded or the saved layout is
        ' restored.
        tileControl.AllowDrag = True
        tileControl.AllowDragTilesBetweenGroups = True
        tileControl.ItemSize = 90
        tileControl.IndentBetweenItems = 13
        tileControl.IndentBetweenGroups = 28
        LoadTileIcons()
        StartupTimer.Log("00 시작화면", "Load> 타일 아이콘")
        ' Custom tiles must exist before TryRestoreTiles, which only accepts a file naming exactly
        ' the tiles present; a missing custom tile would make the file look mismatched and get it
        ' deleted.
        LoadCustomTiles()
        StartupTimer.Log("00 시작화면", "Load> 사용자 타일")
        BuildTileSizeMenu()
        TryRestoreTiles()
        StartupTimer.Log("00 시작화면", "Load> 타일 배치 복원")
        ' Checked after the restore, so this covers both a never-saved layout and a file that
        ' TryRestoreTiles deleted as unusable.
        If Not IO.File.Exists(TilesTxtPath()) Then ApplyDefaultTileLayout()
        Try
            Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(RegPath)
                ' Absent values default to "0"; only the text "1" turns dark mode or the collapsed
                ' side panel on.
                isDarkMode = key IsNot Nothing AndAlso CStr(If(key.GetValue("시작다크모드"), "0")) = "1"
                If key IsNot Nothing AndAlso CStr(If(key.GetValue("시작패널접힘"), "0")) = "1" Then SetSideCollapsed(True)
            End Using
        Catch
        End Try
        btnRegister.Font = New Font("맑은 고딕", 9.0F, FontStyle.Bold)
        btnRegister.TextAlign = ContentAlignment.MiddleCenter
        btnRegister.Padding = New Padding(18, 0, 0, 0)
        btnPass.FlatStyle = FlatStyle.Flat
        btnPass.TextAlign = ContentAlignment.MiddleCenter
        AddHandler btnRegister.Paint, AddressOf PaintLampBulb
        ApplyStartTheme()
        UpdatePassUI()
        StartupTimer.Log("00 시작화면", "Load> 테마·비번칸")
        Update사용권한표시()
        StartupTimer.Log("00 시작화면", "Load> 사용권한 표시")
        ' Leaves no control focused when the window first appears.
        Me.ActiveControl = Nothing
        Try
            ' Pairs with the SuspendLayout at the start of Load.
            Me.ResumeLayout(True)
        Catch
        End Try
        StartupTimer.Log("00 시작화면", "── Load 끝")
    End Sub

    ''' <summary>
    ''' Fades the form in on a 16 ms UI timer whose Tick handler lives in FadeInState; nothing is
    ''' started when the form is already opaque.
    ''' </summary>
    Private Sub FadeInStart()
        Try
            Dim state As New FadeInState()
            state.OwnerForm = Me
            If Me.Opacity >= 1.0 Then Return
            state.FadeTimer = New System.Windows.Forms.Timer() With {.Interval = 16}
            AddHandler state.FadeTimer.Tick, AddressOf state.OnFadeTick
            state.FadeTimer.Start()
        Catch
            Try
                ' On any failure the form is made fully opaque so it is never left invisible.
                Me.Opacity = 1.0
            Catch
            End Try
        End Try
    End Sub

    Private Sub StartForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        StartupTimer.Log("00 시작화면", "── 화면에 뜸(Shown)")
        Try
            Dim state As New ShownTimerState()
            state.OwnerForm = Me
            ' Two UI timers, 60 ms and 3000 ms, are started with handlers in ShownTimerState.
            state.StartFadeTimer = New System.Windows.Forms.Timer() With {.Interval = 60}
            AddHandler state.StartFadeTimer.Tick, AddressOf state.OnStartFadeTick
            state.StartFadeTimer.Start()
            state.ShowTimer = New System.Windows.Forms.Timer() With {.Interval = 3000}
            AddHandler state.ShowTimer.Tick, AddressOf state.OnShowTick
            state.ShowTimer.Start()
        Catch
            Try
                ' If the timers cannot be set up, the form is shown at once and the splash is
                ' closed directly.
                Me.Opacity = 1.0
                SplashScreen.CloseSplash()
            Catch
            End Try
        End Try
        ' Guards the checks below so they run once per form instance, even if Shown is raised
        ' again.
        If startupChecked Then Return
        startupChecked = True
        Me.ActiveControl = Nothing
        ' Test hook: a 5000 ms timer whose Tick is handled by AutoRegisterTrigger.
        If Environment.GetEnvironmentVariable("LANLENIX_TEST_REGISTER") = "1" Then
            Dim trigger As New AutoRegisterTrigger()
            trigger.OwnerForm = Me
            시험로그("Shown 훅 발동 — 5초 뒤 클릭 예약")
            trigger.Timer = New System.Windows.Forms.Timer() With {.Interval = 5000}
            AddHandler trigger.Timer.Tick, AddressOf trigger.OnTick
            trigger.Timer.Start()
        End If
        ' With LANLENIX_PASSTEST set, only RunPassTest runs and the form then closes.
        If Environment.GetEnvironmentVariable("LANLENIX_PASSTEST") = "1" Then
            RunPassTest()
            Me.Close()
        Else
            ' Skipped when update information was already fetched earlier in startup.
            If UpdateService.StartupPreChecked Then Return
            ' The update fetch runs on a thread-pool thread so the UI stays responsive;
            ' StartPolling is marshalled back to the UI thread through BeginInvoke.
            Task.Run(Sub()
                         Try
                             Dim ctx As New StartupContext()
                             ctx.Owner = Me
                             ctx.Update = UpdateService.FetchUpdateInfo()
                             Try
                                 ' BeginInvoke throws if the form's handle is gone, so that
                                 ' failure is absorbed here rather than logged.
                                 Me.BeginInvoke(New UiCallback(AddressOf ctx.StartPolling))
                             Catch
                             End Try
                         Catch ex As Exception
                             LogErr("FetchUpdateInfo", ex)
                         End Try
                     End Sub)
        End If
    End Sub

    ' 배치 파일 경로
    Private Function TilesTxtPath() As String
        Return IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "start_tiles2.txt")
    End Function

    ' 현재 있는 모든 타일 (원본 Name → TileItem)
    Private Function AllTilesByName() As Dictionary(Of String, TileItem)
        ' Keyed by Name; only tiles currently in a group are included, so hidden tiles are not,
        ' and a repeated name keeps the last tile found.
        Dim d As New Dictionary(Of String, TileItem)
        For Each g As TileGroup In tileControl.Groups
            For Each t As TileItem In g.Items
                d(t.Name) = t
            Next
        Next
        Return d
    End Function

    Private Sub ApplyDefaultTileLayout()
        Try
            ' Hidden tiles are merged in so a reset brings them back; on a name clash the visible
            ' tile wins.
            Dim all = AllTilesByName()
            For Each kv In hiddenTiles
                If Not all.ContainsKey(kv.Key) Then all(kv.Key) = kv.Value
            Next
            hiddenTiles.Clear()

            ' Custom tiles are recognised by a Tag starting with "custom:".
            Dim pendingCustoms As New List(Of TileItem)
            For Each kv In all
                Dim t = TryCast(kv.Value.Tag, String)
                If t IsNot Nothing AndAlso t.StartsWith("custom:") Then pendingCustoms.Add(kv.Value)
            Next

            tileControl.BeginUpdate()
            Try
                For Each g As TileGroup In tileControl.Groups
                    ' Every group is emptied first; only tiles named in DEFAULT_TILE_LAYOUT are
                    ' added back below.
                    g.Items.Clear()
                Next

                For Each layout As String() In DEFAULT_TILE_LAYOUT
                    If Not all.ContainsKey(layout(0)) Then Continue For
                    ' The group index is capped at the last group, e.g. "5" with three groups
                    ' becomes 2; it is below 0 only for a negative entry or when there are no
                    ' groups, and that tile goes to hiddenTiles.
                    Dim gi = Math.Min(CInt(layout(1)), tileControl.Groups.Count - 1)
                    If gi < 0 Then
                        hiddenTiles(layout(0)) = all(layout(0))
                        Continue For
                    End If
                    ' Custom tiles are placed in tileUserMgr's group just before tileUserMgr
                    ' itself.
                    If layout(0) = "tileUserMgr" Then
                        For Each c In pendingCustoms
                            tileControl.Groups(gi).Items.Add(c)
                        Next
                    End If
                    Dim sz As TileItemSize
                    ' Size text that does not name a TileItemSize falls back to Medium.
                    If Not [Enum].TryParse(layout(2), sz) Then sz = TileItemSize.Medium
                    Dim ti = all(layout(0))
                    ti.ItemSize = sz
                    tileControl.Groups(gi).Items.Add(ti)
                Next
            Finally
                ' EndUpdate runs even if adding fails; the outer Catch then discards the error.
                tileControl.EndUpdate()
            End Try
        Catch
        End Try
    End Sub

    ' 타일 배치 초기화
    Private Sub OnResetTiles(sender As Object, e As EventArgs) Handles btnResetTiles.Click
        Try
            ' With the file gone, the next start finds no saved layout; FormClosing will write the
            ' freshly applied default again.
            IO.File.Delete(TilesTxtPath())
        Catch
        End Try
        ApplyDefaultTileLayout()
    End Sub

    ' 타일 배치를 파일에 저장 — 형식: Name|GroupIndex|ItemSize
    Private Sub SaveTilesLayout()
        Try
            Dim sb As New Text.StringBuilder()
            ' One line per tile, e.g. "tileUserMgr|0|Medium"; the group number is the group's
            ' position in Groups, so restoring relies on the same group order.
            For gi = 0 To tileControl.Groups.Count - 1
                For Each t As TileItem In tileControl.Groups(gi).Items
                    sb.AppendLine(String.Join("|", {t.Name, gi.ToString(), t.ItemSize.ToString()}))
                Next
            Next
            For Each kv In hiddenTiles
                ' Hidden tiles are written with group -1 so the file lists every tile name, as
                ' TryRestoreTiles requires.
                sb.AppendLine(String.Join("|", {kv.Key, "-1", kv.Value.ItemSize.ToString()}))
            Next
            IO.File.WriteAllText(TilesTxtPath(), sb.ToString(), System.Text.Encoding.UTF8)
        Catch
        End Try
    End Sub

    ' 파일에서 타일 배치 복원. 실패 시 파일 삭제.
    Private Sub TryRestoreTiles()
        Dim f = TilesTxtPath()
        ' No file means nothing is changed here; Load then applies the default layout.
        If Not IO.File.Exists(f) Then Return
        Try
            Dim allTiles = AllTilesByName()
            Dim pairs As New List(Of Tuple(Of String, Integer, TileItemSize))
            Dim seen As New HashSet(Of String)
            For Each line In IO.File.ReadAllLines(f)
                Dim trimmed = line.Trim()
                If trimmed = "" Then Continue For
                Dim parts = trimmed.Split("|"c)
                ' A line with too few fields or a non-numeric group stops the restore without
                ' touching the tiles or deleting the file.
                If parts.Length < 3 Then Return
                Dim gi As Integer
                If Not Integer.TryParse(parts(1), gi) Then Return
                Dim sz As TileItemSize
                If Not [Enum].TryParse(parts(2), sz) Then sz = TileItemSize.Medium
                ' Group numbers are clamped: anything below -1 becomes hidden, anything past the
                ' last group goes to the last one, e.g. 7 with three groups becomes 2.
                If gi < -1 Then gi = -1
                If gi > tileControl.Groups.Count - 1 Then gi = tileControl.Groups.Count - 1
                pairs.Add(Tuple.Create(parts(0), gi, sz))
                ' A name repeated in the file adds two entries to pairs but only one to seen.
                seen.Add(parts(0))
            Next

            ' 구버전 배치 파일 자동 초기화: tileResearch 또는 tileAlrimi 가 보이는 그룹에 있는 경우
            If pairs.Exists(Function(x) (x.Item1 = "tileResearch" OrElse x.Item1 = "tileAlrimi") AndAlso x.Item2 >= 0) Then
                Try : IO.File.Delete(f) : Catch : End Try
                Return
            End If

            ' The file is used only if it names exactly the current tiles; a tile added or removed
            ' since the last save makes it unusable, so it is deleted and defaults apply.
            If seen.Count <> allTiles.Count OrElse Not seen.SetEquals(allTiles.Keys) Then
                Try
                    IO.File.Delete(f)
                Catch
                End Try
                Return
            End If

            tileControl.BeginUpdate()
            Try
                For Each g As TileGroup In tileControl.Groups
                    g.Items.Clear()
                Next
                For Each tp In pairs
                    Dim ti = allTiles(tp.Item1)
                    ti.ItemSize = tp.Item3
                    ' Negative groups mean hidden: the tile is kept in hiddenTiles, not in any
                    ' group.
                    If tp.Item2 < 0 Then
                        hiddenTiles(tp.Item1) = ti
                    Else
                        tileControl.Groups(tp.Item2).Items.Add(ti)
                    End If
                Next
            Finally
                tileControl.EndUpdate()
            End Try
        Catch
            ' Any exception while reading or applying deletes the file.
            Try : IO.File.Delete(f) : Catch : End Try
        End Try
    End Sub


    Private Sub BuildTileSizeMenu()
        ' One shared menu serves every tile; the handlers act on rightTile, set when the menu is
        ' opened.
        tileSizeMenu = New ContextMenuStrip()
        Dim miSmall = tileSizeMenu.Items.Add("작게")
        Dim miMedium = tileSizeMenu.Items.Add("보통")
        Dim miLarge = tileSizeMenu.Items.Add("크게(2칸)")
        Dim miWide = tileSizeMenu.Items.Add("와이드(가로)")

        AddHandler miSmall.Click, AddressOf SetSmallTileSize
        AddHandler miMedium.Click, AddressOf SetWideTileSize
        AddHandler miLarge.Click, AddressOf SetMediumTileSize
        AddHandler miWide.Click, AddressOf SetLargeTileSize

        ' The delete and hide items below are shown or hidden per click by
        ' tileControl_RightItemClick.
        deleteMenuSep = New ToolStripSeparator()
        tileSizeMenu.Items.Add(deleteMenuSep)
        deleteMenuItem = tileSizeMenu.Items.Add("프로그램 삭제")
        AddHandler deleteMenuItem.Click, AddressOf DeleteRightClickedTile
        hideMenuItem = tileSizeMenu.Items.Add("타일 지우기")
        AddHandler hideMenuItem.Click, AddressOf HideRightClickedTile
    End Sub

    Private Sub SetTileSize(sz As TileItemSize)
        ' Does nothing until some tile has been right-clicked.
        If rightTile IsNot Nothing Then
            rightTile.ItemSize = sz
        End If
    End Sub

    Private Sub HideTile(it As TileItem)
        Try
            If it Is Nothing Then Return
            Dim g = FindTileGroup(it)
            If g IsNot Nothing Then g.Items.Remove(it)
            ' The tile is kept by name rather than discarded, and the layout is saved at once so
            ' the file records it with group -1.
            hiddenTiles(it.Name) = it
            SaveTilesLayout()
        Catch
        End Try
    End Sub

    Private Sub tileControl_RightItemClick(sender As Object, e As TileItemEventArgs) Handles tileControl.RightItemClick
        ' Custom tiles get the delete item, built-in tiles get the hide item instead.
        rightTile = e.Item
        Dim tag = TryCast(rightTile.Tag, String)
        Dim isCustom = tag IsNot Nothing AndAlso tag.StartsWith("custom:")
        deleteMenuSep.Visible = True
        deleteMenuItem.Visible = isCustom
        hideMenuItem.Visible = Not isCustom
        tileSizeMenu.Show(Cursor.Position)
    End Sub

    Private Sub DeleteCustomProgram(tile As TileItem)
        If tile Is Nothing Then Exit Sub
        Dim tag = TryCast(tile.Tag, String)
        If tag Is Nothing OrElse Not tag.StartsWith("custom:") Then Exit Sub
        ' The label shown in the prompt is the first element's text, or empty when the tile has no
        ' elements.
        Dim label = If(tile.Elements.Count > 0, SafeStr(tile.Elements(0).Text), "")
        If EduMsg.Show("'" & label & "' 을(를) 메뉴에서 삭제할까요?", "프로그램 삭제",
                       MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub
        Dim grp = FindTileGroup(tile)
        ' The tile is dropped from its group without entering hiddenTiles, so SaveCustomTiles,
        ' which reads only visible groups, leaves it out.
        If grp IsNot Nothing Then grp.Items.Remove(tile)
        SaveCustomTiles()
    End Sub

    Private Sub SaveCustomTiles()
        Try
            Dim sb As New Text.StringBuilder()
            For Each grp As TileGroup In tileControl.Groups
                For Each it As TileItem In grp.Items
                    Dim tag = TryCast(it.Tag, String)
                    If tag IsNot Nothing AndAlso tag.StartsWith("custom:") Then
                        Dim lbl = If(it.Elements.Count > 0, SafeStr(it.Elements(0).Text), "")
                        ' Substring(7) strips the seven-character "custom:" prefix, e.g. label "X"
                        ' with Tag "custom:C:\x.exe" is written as "X|C:\x.exe".
                        sb.AppendLine(lbl & "|" & tag.Substring(7))
                    End If
                Next
            Next
            IO.File.WriteAllText(CustomFilePath(), sb.ToString(), System.Text.Encoding.UTF8)
        Catch
        End Try
    End Sub

    Private Sub StartForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            StartupGuard.시작로그("시작화면 닫힘 이유=" & e.CloseReason.ToString() &
                              " 취소=" & e.Cancel &
                              " 보임=" & Me.Visible &
                              " 위치=" & Me.Bounds.ToString())
        Catch : End Try
        ' Application.Exit() 에 의한 중복 종료 시 레지스트리 저장 건너뜀
        If Me.중복으로종료 Then Return
        ' The tile layout is saved before the window bounds.
        SaveTilesLayout()
        SaveBounds()
    End Sub

    ''' <summary>
    ''' A second Shown handler that only logs the window's position, screen and state.
    ''' </summary>
    Private Sub 시작화면진단_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            StartupGuard.시작로그("시작화면 Shown 위치=" & Me.Bounds.ToString() &
                                  " 화면=" & Screen.FromControl(Me).DeviceName &
                                  " 상태=" & Me.WindowState.ToString() &
                                  " 재시작=" & StartForm.재시작으로시작)
        Catch : End Try
    End Sub

    Private Sub SaveBounds()
        Try
            ' Maximized/Minimized 상태에서 WriteReg 하면 창 복원 시 최대화 모드로 깨질 수 있음
            ' → 정상(Normal) 상태의 실제 화면 크기를 RestoreBounds 로 저장
            Dim rc = If(Me.WindowState = FormWindowState.Normal, Me.Bounds, Me.RestoreBounds)
            ' Four bounds values and the window state go to the registry through WriteReg; a
            ' minimized window is recorded as "Normal" with its restore bounds.
            WriteReg("창X", rc.X.ToString())
            WriteReg("창Y", rc.Y.ToString())
            WriteReg("창너비", rc.Width.ToString())
            WriteReg("창높이", rc.Height.ToString())
            WriteReg("창상태", If(Me.WindowState = FormWindowState.Maximized, "Max", "Normal"))
        Catch
        End Try
    End Sub

End Class
End Namespace
