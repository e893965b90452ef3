' Part of StartForm that handles registry-backed settings (identity values, a DPAPI-protected
' password, the weekly view choice, the permission label) and the user-defined start-screen tiles.
' Custom tiles are kept one per line as "name|target" in a UTF-8 text file. LoadCustomTiles
' rebuilds them inside the group that holds tileUserMgr. The add flow (popup, then a picker
' dialog, then AskTileName, then RegisterCustomItem) appends a line to the file and inserts the
' tile at once. Tile clicks are dispatched by the item's Tag string: "addprog", "custom:" targets,
' or a module key passed to LaunchModule.
Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.XtraEditors.Controls

Namespace Forms
Partial Public Class StartForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Creates or opens the RegPath subkey under HKEY_CURRENT_USER and stores the value as a
    ''' string. Any registry error is swallowed, so callers get no signal that a write failed.
    ''' </summary>
    Private Sub WriteReg(ByVal name As String, ByVal value As String)
        Try
            Using k = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(RegPath)
                k.SetValue(name, value)
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Picks the weekly screen key from the stored "형태" number. The current term is tried first,
    ''' then "1학기" and "2학기", and the first value that parses as an integer wins.
    ''' </summary>
    Private Function 주간형태진입점() As String
        Dim 형태값 As Integer = -1
        Try
            Dim root As String = "Software\LanlenixInfo\LanlenixTogether\주간형태"
            For Each 학기 As String In {AppSettings.gHakki, "1학기", "2학기"}
                Dim [sub] As String = $"{root}\{AppSettings.gYear}_{학기}_{AppSettings.gHaknyun}_{AppSettings.gBan}"
                Dim o = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\" & [sub], "형태", Nothing)
                ' A value that is present but not numeric leaves 형태값 at 0 after TryParse, and the
                ' loop goes on to the next term.
                If o IsNot Nothing AndAlso Integer.TryParse(o.ToString(), 형태값) Then
                    Exit For
                End If
            Next
        Catch
        End Try
        ' Example: a stored "3" returns "weeklysubject". A missing or unmapped value (-1, 0, 5…)
        ' falls to the 현재구분() check instead.
        Select Case 형태값
            Case 2 : Return "weekly"
            Case 3 : Return "weeklysubject"
            Case 7 : Return "weeklyjeondam"
            Case 1 : Return "weeklyhoriz"
            Case Else
                '  형태 저장값이 없어도 자동 현재구분(수업/전담)으로 폴백
                Return If(현재구분() = "전담", "weeklyjeondam", "weeklyhoriz")
        End Select
    End Function

    Private Sub WritePassReg(ByVal name As String, ByVal value As String)
        ' 패스워드는 다른 회원 설정(아이디/이름/학교 등) 불러올 때 같이 로드되므로,
        ' 평문 레지스트리에 저장되면 사용자에게 노출됨. Windows DPAPI(현재 사용자 계정 범위)로 암호화 저장.
        Try
            ' A Nothing value is stored as the encryption of an empty string, so ReadPassReg later
            ' returns "".
            Dim plainBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(If(value, ""))
            Dim encrypted As Byte() = System.Security.Cryptography.ProtectedData.Protect(
                plainBytes, Nothing, System.Security.Cryptography.DataProtectionScope.CurrentUser)
            ' The "dpapi:" prefix is what lets ReadPassReg tell encrypted values from plain ones.
            ' The Base64 text keeps the binary output storable as a registry string.
            WriteReg(name, "dpapi:" & Convert.ToBase64String(encrypted))
        Catch
            ' 암호화 실패 시 일단 평문이라도 저장(로그인 자동화가 깨지는 것을 막음)
            WriteReg(name, If(value, ""))
        End Try
    End Sub

    ''' <summary>
    ''' Values without the prefix are returned as they are. A prefixed value that fails to decode or
    ''' decrypt (for example one written under another Windows account) yields "".
    ''' </summary>
    Private Function ReadPassReg(ByVal name As String) As String
        Dim raw As String = ReadReg(name)
        If raw = "" Then Return ""
        If Not raw.StartsWith("dpapi:") Then Return raw
        Try
            ' Substring(6) drops exactly the six characters of "dpapi:" before Base64 decoding.
            Dim encrypted As Byte() = Convert.FromBase64String(raw.Substring(6))
            Dim plainBytes As Byte() = System.Security.Cryptography.ProtectedData.Unprotect(
                encrypted, Nothing, System.Security.Cryptography.DataProtectionScope.CurrentUser)
            Return System.Text.Encoding.UTF8.GetString(plainBytes)
        Catch
            Return ""
        End Try
    End Function

    Private Sub WriteIdentityRegistry()
        ' Nothing is written when the school is empty or equals "quarivio", so earlier registry
        ' values stay.
        If AppSettings.gSchool = "" OrElse AppSettings.gSchool = "quarivio" Then Return
        '  시도/학교 등 지리 정보는 "다른 프로그램 연결"(Leo타자연습·투클 등)에서도
        '  단일 소스로 사용되므로 게스트/관리자 무관하게 항상 저장한다.
        WriteReg("시도명", AppSettings.gCity)
        ' 학반아이디() is written under two names ("이지에듀아이디" and "학반아이디"), and the city is written
        ' twice as well, so every key the other programs read gets a value.
        WriteReg("학교명", AppSettings.gSchool)

        '  이하 항목들은 "다른 프로그램 연결"에서 사용 중이므로 그대로 유지한다.
        WriteReg("이지에듀아이디", 학반아이디())
        WriteReg("이지에듀그룹명", 그룹명())
        WriteReg("이지에듀버전", AppSettings.gYear)
        WriteReg("투클시도명", AppSettings.gCity)
        WriteReg("투클학교명", 학교약칭())
        WriteReg("학반아이디", 학반아이디())
    End Sub

    ''' <summary>
    ''' Refreshes the permission label. Any non-empty code other than "N" or "C" counts as granted
    ''' and gets the grey colour; an empty, "N" or "C" code gets orange. A failure is logged instead
    ''' of being shown.
    ''' </summary>
    Private Sub Update사용권한표시()
        Try
            Dim perm = AppSettings.사용권한()
            lblPermission.Text = "사용권한 : " & AppSettings.사용권한표시()
            Dim ok = perm <> "" AndAlso perm <> "N" AndAlso perm <> "C"
            If ok Then
                lblPermission.ForeColor = Color.FromArgb(205, 208, 212)
            Else
                lblPermission.ForeColor = Color.FromArgb(255, 178, 84)
            End If
        Catch ex As Exception
            LogErr("Update사용권한표시", ex)
        End Try
    End Sub

    '  연도별 투게더 사용권한 읽기: 현재연도 → 2026년 이하이면 레거시 폴백
    Private Function 투게더사용권한읽기() As String
        ' The year-prefixed key is read first. The unprefixed legacy key is consulted only when
        ' that is empty and the year is 2026 or earlier.
        Dim p As String = ReadReg(AppSettings.gYear & "투게더사용권한")
        If p = "" AndAlso AppSettings.gYearInt <= 2026 Then p = ReadReg("투게더사용권한")
        Return p
    End Function

    ''' <summary>
    ''' Re-reads the permission before showing it, so the message and the label agree.
    ''' </summary>
    Private Sub lblPermission_Click(sender As Object, e As EventArgs) Handles lblPermission.Click
        Update사용권한표시()
        EduMsg.Show(AppSettings.gSchool & " [" & AppSettings.gCity & "] " & _
                    "사용권한 : " & AppSettings.사용권한표시(), "사용권한 확인", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub


    ''' <summary>
    ''' Finds an executable of the product by trying the registered install folder, then the parent
    ''' of the startup folder, then the fixed C: folder. The first path that exists is returned.
    ''' </summary>
    Private Function 투게더exe경로(ByVal 파일 As String) As String
        Dim candidates As New List(Of String)
        Try
            Dim s As String = CType(My.Computer.Registry.GetValue( _
                "HKEY_CURRENT_USER\Software\LanlenixInfo\LanlenixTogether", "설치위치", ""), String)
            If s <> "" Then candidates.Add(IO.Path.Combine(s, 파일))
        Catch
        End Try
        candidates.Add(IO.Path.Combine(ToPath(), 파일))
        candidates.Add(IO.Path.Combine("C:\LanlenixTogether", 파일))

        For Each path In candidates
            If IO.File.Exists(path) Then Return path
        Next
        ' When none exists, the ToPath-based path is returned. It is at index 0 when the registry
        ' value was empty (two candidates) and at index 1 when it was set (three candidates), and
        ' Count-2 hits it in both cases. LaunchExe then reports that path as missing.
        Return candidates(candidates.Count - 2)
    End Function

    ''' <summary>
    ''' Parent of the startup folder. GetParent gives Nothing at a drive root, and in that case the
    ''' startup folder itself is used.
    ''' </summary>
    Private Function ToPath() As String
        Try
            Dim p As IO.DirectoryInfo = IO.Directory.GetParent(Application.StartupPath)
            If p IsNot Nothing Then Return p.FullName
        Catch
        End Try
        Return Application.StartupPath
    End Function

    ''' <summary>
    ''' Returns False after showing a message when the file is missing or Process.Start throws, and
    ''' True once the process starts. An empty args string starts the file without arguments.
    ''' </summary>
    Private Function LaunchExe(ByVal fullPath As String, Optional ByVal args As String = "") As Boolean
        If Not IO.File.Exists(fullPath) Then
            EduMsg.Show(IO.Path.GetFileName(fullPath) & " 파일을 찾을 수 없습니다." & Environment.NewLine & fullPath, _
                "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If
        Try
            If args = "" Then
                Process.Start(fullPath)
            Else
                Process.Start(fullPath, args)
            End If
            Return True
        Catch ex As Exception
            EduMsg.Show("실행 중 오류: " & ex.Message, "알림", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End Try
    End Function

#Region "회원정의 > 화면구성정의(시작화면) 타일 수정"

    '  사용자 지정 타일: 프로그램(실행파일)·웹사이트(URL)·폴더를 타일로 추가해
    '  원하는 메뉴를 구성. 프로그램자료/start_custom.txt
    '  한 줄당 "메뉴이름|대상" 형식(대상=실행파일 경로 / URL / 폴더 경로), 사용자 타일맵 그룹에 추가됨.
    Private Shared Function IsUrl(ByVal target As String) As Boolean
        If String.IsNullOrEmpty(target) Then Return False
        Dim t As String = target.Trim().ToLowerInvariant()
        Return t.StartsWith("http://") OrElse t.StartsWith("https://") OrElse t.StartsWith("www.")
    End Function

    ''' <summary>
    ''' Tests run in a fixed order: URL first, then an existing directory, and anything else is
    ''' treated as a program path. A missing program is therefore reported by LaunchExe.
    ''' </summary>
    Private Sub LaunchCustom(ByVal target As String)
        If String.IsNullOrWhiteSpace(target) Then Return
        target = target.Trim()
        Try
            If IsUrl(target) Then
                Dim u As String = If(target.StartsWith("www.", StringComparison.OrdinalIgnoreCase), "http://" & target, target)
                Process.Start(New ProcessStartInfo(u) With {.UseShellExecute = True})
            ElseIf IO.Directory.Exists(target) Then
                ' The folder is quoted so that paths containing spaces reach explorer.exe as one
                ' argument.
                Process.Start("explorer.exe", """" & target & """")
            Else
                LaunchExe(target)
            End If
        Catch ex As Exception
            EduMsg.Show("실행 중 오류: " & ex.Message, "알림", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private ReadOnly Property BasePath As String
        Get
            Return Application.StartupPath
        End Get
    End Property
    Private ReadOnly Property CurrentYear As String
        Get
            Return AppSettings.gYear
        End Get
    End Property

#End Region


    ''' <summary>
    ''' Tags with no string or an empty string are ignored. Substring(7) strips "custom:" and leaves
    ''' the stored target.
    ''' </summary>
    Private Sub tileControl_ItemClick(sender As Object, e As TileItemEventArgs) Handles tileControl.ItemClick
        Dim key As String = TryCast(e.Item.Tag, String)
        If key Is Nothing OrElse key = "" Then Return
        '  사용자타일맵(tileUserMgr): 프로그램/웹사이트/폴더 추가
        If key = "addprog" Then
            AddCustomProgram() : Return
        End If
        '  사용자 지정 타일(프로그램·URL·폴더)
        If key.StartsWith("custom:") Then
            LaunchCustom(key.Substring(7)) : Return
        End If

        LaunchModule(key)
    End Sub

    Private Function CustomFilePath() As String
        ' Located under AppSettings.GetBasePath(), not under the startup folder used by BasePath.
        Return IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "start_custom.txt")
    End Function

    ''' <summary>
    ''' Returns Nothing when the item is in no group. Both callers then skip adding tiles.
    ''' </summary>
    Private Function FindTileGroup(ByVal item As TileItem) As TileGroup
        For Each g As TileGroup In tileControl.Groups
            If g.Items.Contains(item) Then Return g
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' idx only makes the item Name unique. The full target is kept in Tag, while the visible text
    ''' is cut to four characters.
    ''' </summary>
    Private Function MakeCustomTile(ByVal nm As String, ByVal fp As String, ByVal idx As Integer) As TileItem
        Dim item As New DevExpress.XtraEditors.TileItem()
        item.Name = "tileCustom_" & idx
        item.Tag = "custom:" & fp
        item.ItemSize = TileItemSize.Medium

        item.AppearanceItem.Normal.BackColor = Color.FromArgb(47, 111, 180)
        item.AppearanceItem.Normal.BorderColor = Color.FromArgb(47, 111, 180)
        item.AppearanceItem.Normal.ForeColor = Color.White
        item.AppearanceItem.Normal.Font = New Font("맑은 고딕", 11, FontStyle.Bold)
        item.AppearanceItem.Normal.Options.UseBackColor = True
        item.AppearanceItem.Normal.Options.UseBorderColor = True
        item.AppearanceItem.Normal.Options.UseForeColor = True
        item.AppearanceItem.Normal.Options.UseFont = True

        Dim el As New TileItemElement()
        If nm.Length > 4 Then nm = nm.Substring(0, 4)
        el.Text = nm
        el.ImageToTextAlignment = TileControlImageToTextAlignment.Left
        el.ImageAlignment = TileItemContentAlignment.MiddleCenter
        el.TextAlignment = TileItemContentAlignment.MiddleCenter
        '  실행파일은 자신의 대표 아이콘, URL/폴더는 전용 단색 글리프 아이콘
        el.Image = CustomTileIcon(fp, 56)
        el.ImageSize = New Size(56, 56)
        item.Elements.Add(el)
        Return item
    End Function

    Private Shared Function CustomTileIcon(ByVal target As String, ByVal size As Integer) As Bitmap
        If IsUrl(target) Then Return GlyphIcon(&HE774, size)                        '  인터넷 주소
        If IO.Directory.Exists(target) Then Return GlyphIcon(&HE8B7, size)          '  폴더
        Return ExtractProgramIcon(target, size)                                   '  실행프로그램: 자신의 아이콘
    End Function

    '  실행파일(exe/lnk)의 대표 아이콘을 추출해 타일 크기 비트맵으로 반환
    Private Shared Function ExtractProgramIcon(ByVal fp As String, ByVal size As Integer) As Bitmap
        Try
            ' A missing or unreadable file throws here, and the catch below then supplies the
            ' program glyph.
            Using ico As Icon = Icon.ExtractAssociatedIcon(fp)
                If ico IsNot Nothing Then
                    ' The icon is drawn scaled into a size×size bitmap with high-quality settings,
                    ' so small shell icons are enlarged smoothly.
                    Dim bmp As New Bitmap(size, size)
                    Using g As Graphics = Graphics.FromImage(bmp)
                        g.InterpolationMode = Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
                        g.SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias
                        g.PixelOffsetMode = Drawing.Drawing2D.PixelOffsetMode.HighQuality
                        g.DrawIcon(ico, New Rectangle(0, 0, size, size))
                    End Using
                    Return bmp
                End If
            End Using
        Catch
        End Try
        '  아이콘 추출 실패 시 프로그램 글리프로 폴백
        Return GlyphIcon(&HE7C4, size)
    End Function

    ''' <summary>
    ''' Silently does nothing if the file or the tileUserMgr group is missing. Any read error also
    ''' leaves the tiles that were already added.
    ''' </summary>
    Private Sub LoadCustomTiles()
        Try
            Dim path As String = CustomFilePath()
            If Not IO.File.Exists(path) Then Return
            Dim group As TileGroup = FindTileGroup(tileUserMgr)
            If group Is Nothing Then Return
            Dim idx As Integer = 0
            For Each line As String In IO.File.ReadAllLines(path, System.Text.Encoding.UTF8)
                Dim ln As String = line.Trim()
                If ln = "" Then Continue For
                ' The split is limited to two parts, so a target containing "|" stays whole. Lines
                ' with no "|" are skipped.
                Dim parts() As String = ln.Split(New Char() {"|"c}, 2)
                If parts.Length < 2 Then Continue For
                Dim item As TileItem = MakeCustomTile(parts(0), parts(1), idx)
                ' Each tile goes in just before tileUserMgr. Because that index moves forward each
                ' time, tiles keep the file's order and the add tile stays after them.
                group.Items.Insert(group.Items.IndexOf(tileUserMgr), item)
                idx += 1
            Next
        Catch
        End Try
    End Sub

    '  '사용자 타일맵' 타일 Click: 종류 선택 후 타일 추가
    Private Sub AddCustomProgram()
        Dim popup As New ContextMenuStrip()
        Dim popupFont As New Font("맑은 고딕", 10)
        popup.Font = popupFont
        ' Disposal is queued with BeginInvoke rather than done inside Closed, so the popup and its
        ' font are not released while close and item-click processing is still running.
        AddHandler popup.Closed, Sub() BeginInvoke(New MethodInvoker(Sub()
                                                                         popup.Dispose()
                                                                         popupFont.Dispose()
                                                                     End Sub))
        Dim miProg As ToolStripItem = popup.Items.Add("프로그램 · 바로가기")
        Dim miUrl As ToolStripItem = popup.Items.Add("웹사이트 (인터넷 주소)")
        Dim miFolder As ToolStripItem = popup.Items.Add("폴더 열기")
        AddHandler miProg.Click, Sub() RequestAddCustomExe()
        AddHandler miUrl.Click, Sub() RequestAddCustomWebsite()
        AddHandler miFolder.Click, Sub() RequestAddCustomFolder()
        popup.Show(Cursor.Position)
    End Sub

    '  최대 4글자 메뉴이름 입력(기본값 제안). 취소/공백이면 Nothing 반환
    Private Function AskTileName(ByVal caption As String, ByVal defName As String) As String
        ' The default is cut to four characters too, because DefaultResponse is not limited by the
        ' editor's MaxLength.
        If defName.Length > 4 Then defName = defName.Substring(0, 4)
        Dim ed As New DevExpress.XtraEditors.TextEdit()
        ed.Properties.MaxLength = 4
        ed.Properties.NullValuePrompt = "예: 드라이브"
        Dim val As Object = XtraInputBox.Show(New XtraInputBoxArgs() With {
            .Caption = caption,
            .Prompt = "메뉴에 표시할 이름 (최대 4글자):",
            .Editor = ed,
            .DefaultResponse = defName,
            .DefaultButtonIndex = 0})
        ' A cancelled box returns Nothing. Blank input also returns Nothing, so callers only need
        ' one check.
        If val Is Nothing Then Return Nothing
        Dim nm As String = Convert.ToString(val).Trim()
        If nm = "" Then Return Nothing
        If nm.Length > 4 Then nm = nm.Substring(0, 4)
        Return nm
    End Function

    '  파일에 영구 저장 + 현재 화면 즉시 반영
    Private Sub RegisterCustomItem(ByVal nm As String, ByVal target As String)
        Try
            ' The line is saved before the tile is shown. If the append fails, the method returns
            ' without adding a tile, so the screen never shows an entry the file lacks.
            IO.File.AppendAllText(CustomFilePath(), nm & "|" & target & vbCrLf, System.Text.Encoding.UTF8)
        Catch ex As Exception
            EduMsg.Show("저장 실패: " & ex.Message, "알림", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End Try
        Dim group As TileGroup = FindTileGroup(tileUserMgr)
        If group IsNot Nothing Then
            ' Count+100 is always higher than the 0-based indices used by LoadCustomTiles, because
            ' the group holds at least those tiles plus tileUserMgr. This keeps new item names
            ' apart from loaded ones.
            Dim item As TileItem = MakeCustomTile(nm, target, group.Items.Count + 100)
            group.Items.Insert(group.Items.IndexOf(tileUserMgr), item)
        End If
    End Sub

    '  실행프로그램: 파일 선택(+메뉴이름)
    Private Sub AddCustomExe()
        Dim sel As String
        Using dlg As New OpenFileDialog()
            dlg.Title = "메뉴에 추가할 실행프로그램·바로가기 선택"
            dlg.Filter = "프로그램·바로가기 (*.exe;*.lnk)|*.exe;*.lnk|프로그램 (*.exe)|*.exe|모든 파일 (*.*)|*.*"
            dlg.DereferenceLinks = False '  .lnk 는 링크 파일 자체 경로로(원본으로 해석하지 않음)
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
            sel = dlg.FileName
        End Using
        ' The suggested name is the file name without extension. AskTileName cuts it to four
        ' characters.
        Dim nm As String = AskTileName("실행프로그램 등록", IO.Path.GetFileNameWithoutExtension(sel))
        If nm Is Nothing Then Return
        RegisterCustomItem(nm, sel)
    End Sub

    '  웹사이트: 인터넷 주소(+메뉴이름). 프로토콜 생략 시 https:// 부여
    Private Sub AddCustomWebsite()
        Dim ed As New DevExpress.XtraEditors.TextEdit()
        ed.Properties.NullValuePrompt = "예: www.portal.example"
        Dim val As Object = XtraInputBox.Show(New XtraInputBoxArgs() With {
            .Caption = "웹사이트 등록",
            .Prompt = "인터넷 주소(URL):",
            .Editor = ed,
            .DefaultResponse = "https://",
            .DefaultButtonIndex = 0})
        If val Is Nothing Then Return
        Dim url As String = Convert.ToString(val).Trim()
        ' An empty entry or the untouched default is treated as a cancel.
        If url = "" OrElse url = "https://" OrElse url = "http://" Then Return
        If Not IsUrl(url) Then url = "https://" & url
        '  기본 메뉴이름: 도메인 첫 마디(www./https:// 제거)
        Dim bare As String = url.Replace("https://", "").Replace("http://", "").Replace("www.", "")
        Dim sl As Integer = bare.IndexOf("/"c)
        If sl > 0 Then bare = bare.Substring(0, sl)
        Dim dot As Integer = bare.IndexOf("."c)
        If dot > 0 Then bare = bare.Substring(0, dot)
        Dim nm As String = AskTileName("웹사이트 등록", bare)
        If nm Is Nothing Then Return
        RegisterCustomItem(nm, url)
    End Sub

    '  폴더: 폴더 선택(+메뉴이름)
    Private Sub AddCustomFolder()
        Dim sel As String
        Using dlg As New FolderBrowserDialog()
            dlg.Description = "메뉴에 추가할 폴더 선택"
            dlg.ShowNewFolderButton = False
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
            sel = dlg.SelectedPath
        End Using
        ' The suggested name is the last folder name.
        If String.IsNullOrWhiteSpace(sel) Then Return
        Dim nm As String = AskTileName("폴더 등록", New IO.DirectoryInfo(sel).Name)
        If nm Is Nothing Then Return
        RegisterCustomItem(nm, sel)
    End Sub

End Class
End Namespace
