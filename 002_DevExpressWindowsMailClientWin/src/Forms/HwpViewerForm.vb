' Hosts the HWP word processor inside this form by taking its top-level window and making it a
' child of pnlHwp. InitHwp creates or adopts a late-bound COM automation object and registers a
' file-path checker module, writing a registry entry and retrying once if the first registration
' fails. OpenFile calls InitHwp when needed, opens the document, finds the editor window handle
' and restyles and reparents it. The resize and shown handlers then keep it fitted to the panel.
' HwpApplication, hwpWindowHandle and _currentFilePath are shared by the save, folder and close
' handlers, and OnFormClosing detaches the window and releases the object.
Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Public Class HwpViewerForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Late-bound COM object: a caller may pass one to InitHwp, or InitHwp creates it. It stays
    ''' Nothing if creation fails, and btnSaveAs_Click does nothing while it is Nothing.
    ''' </summary>
    Public HwpApplication As Object = Nothing
    ''' <summary>
    ''' Handle of the editor window once found; zero means nothing is embedded, so FitHwpToPanel and
    ''' OnFormClosing skip their window calls.
    ''' </summary>
    Private hwpWindowHandle As IntPtr = IntPtr.Zero
    ''' <summary>
    ''' Last path opened or saved successfully; used as the default save-dialog name and as the
    ''' target of the folder button and file-name label.
    ''' </summary>
    Private _currentFilePath As String = ""

    <System.Runtime.InteropServices.DllImport("dwmapi.dll")>
    Private Shared Function DwmSetWindowAttribute(hwnd As IntPtr, attr As Integer, ByRef attrValue As Integer, attrSize As Integer) As Integer
    End Function

    <System.Runtime.InteropServices.DllImport("user32.dll")>
    Private Shared Function SetParent(hWndChild As IntPtr, hWndNewParent As IntPtr) As IntPtr
    End Function

    <System.Runtime.InteropServices.DllImport("user32.dll")>
    Private Shared Function MoveWindow(hWnd As IntPtr, X As Integer, Y As Integer, nWidth As Integer, nHeight As Integer, bRepaint As Boolean) As Boolean
    End Function

    <System.Runtime.InteropServices.DllImport("user32.dll")>
    Private Shared Function FindWindow(lpClassName As String, lpWindowName As String) As IntPtr
    End Function

    <System.Runtime.InteropServices.DllImport("user32.dll")>
    Private Shared Function SetWindowLong(hWnd As IntPtr, nIndex As Integer, dwNewLong As Integer) As Integer
    End Function

    <System.Runtime.InteropServices.DllImport("user32.dll")>
    Private Shared Function GetWindowLong(hWnd As IntPtr, nIndex As Integer) As Integer
    End Function

    Private Const GWL_STYLE As Integer = -16
    Private Const WS_CHILD As Integer = &H40000000
    Private Const WS_VISIBLE As Integer = &H10000000

    ''' <summary>
    ''' Each block below has an empty Catch, so a failure in title-bar styling or icon loading
    ''' leaves the form's defaults and does not stop construction.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()

        Try
            ' Both attribute values are 32-bit integers passed ByRef with size 4; the return codes
            ' are ignored.
            DwmSetWindowAttribute(Me.Handle, 35, EasyEduColors.HeaderCaptionRef, 4)
            Dim white As Integer = &HFFFFFF
            DwmSetWindowAttribute(Me.Handle, 36, white, 4)
        Catch
        End Try

        Try
            Dim asm = System.Reflection.Assembly.GetExecutingAssembly()
            ' Matching on the name's ending ignores the resource namespace prefix; the first match
            ' wins.
            For Each res In asm.GetManifestResourceNames()
                If res.EndsWith("EasyEdu.ico") Then
                    Using stream = asm.GetManifestResourceStream(res)
                        Me.Icon = New Icon(stream)
                    End Using
                    Exit For
                End If
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Adopts existingHwp when given; otherwise creates the object from its ProgID. On failure it
    ''' shows the error and returns with HwpApplication left Nothing, which OpenFile checks.
    ''' </summary>
    Public Sub InitHwp(Optional existingHwp As Object = Nothing)
        If existingHwp IsNot Nothing Then
            HwpApplication = existingHwp
        Else
            Try
                HwpApplication = CreateObject("HWPFrame.HwpObject")
            Catch ex As Exception
                EduMsg.Show("한글(HWP) 프로그램을 찾을 수 없습니다." & vbCrLf & ex.Message,
                            "HWP 오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End Try
        End If

        Try
            ' A False result leads HwpRegAuto to write the module's DLL path, and registration is
            ' retried once; the retry's result is not checked and exceptions are swallowed.
            Dim regResult As Boolean = CType(HwpApplication.RegisterModule("FilePathCheckDLL", "FilePathCheckerModuleExample"), Boolean)
            If regResult = False Then
                HwpRegAuto()
                HwpApplication.RegisterModule("FilePathCheckDLL", "FilePathCheckerModuleExample")
            End If
        Catch
        End Try

        ' Kept in its own Try so a failure here does not affect module registration.
        Try : HwpApplication.SetMessageBoxMode(&H10) : Catch : End Try
    End Sub

    Public Sub OpenFile(filePath As String)
        ' Creates the object lazily; the second check covers a failed creation.
        If HwpApplication Is Nothing Then InitHwp()
        If HwpApplication Is Nothing Then Return

        Try
            If Not CType(HwpApplication.Open(filePath, "", "versionwarning:false"), Boolean) Then
                EduMsg.Show("파일 열기 실패: " & filePath, "HWP 오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If
            ' The path and titles are updated only after Open reports success.
            _currentFilePath = filePath
            lblFileName.Text = PrettyTitle(filePath)
            Me.Text = "한글 편집 - " & IO.Path.GetFileName(filePath)

            Try
                ' The first editor window is made visible before the code looks for its handle.
                CType(HwpApplication, Object).XHwpWindows.Item(0).Visible = True
            Catch
            End Try
            ' Pumping messages and then pausing gives the editor time to create its window before
            ' the handle lookup.
            Application.DoEvents()
            System.Threading.Thread.Sleep(500)

            ' Active_XHwpWindow 사용
            hwpWindowHandle = IntPtr.Zero
            Try
                ' Primary lookup: reads the active window's WindowHandle up to 20 times, 300 ms
                ' apart with message pumping, so about 6 seconds at most. Any exception here falls
                ' through to the FindWindow search.
                Dim windows As HwpObjectLib.IXHwpWindows = CType(HwpApplication, Object).XHwpWindows
                Dim activeWin As HwpObjectLib.IXHwpWindow = CType(windows.Active_XHwpWindow, HwpObjectLib.IXHwpWindow)
                For retry As Integer = 1 To 20
                    Try
                        If CType(HwpApplication, Object).XHwpWindows.Count > 0 Then
                            hwpWindowHandle = CType(activeWin.WindowHandle, IntPtr)
                            If hwpWindowHandle <> IntPtr.Zero Then Exit For
                        End If
                    Catch
                    End Try
                    System.Threading.Thread.Sleep(300)
                    Application.DoEvents()
                Next
            Catch
            End Try

            ' fallback: FindWindow (빈문서 + 파일명 둘 다)
            If hwpWindowHandle = IntPtr.Zero Then
                ' Fallback matches the exact window title, first the blank-document title, then
                ' the file-name title; for C:\docs\report.hwp the second is "report.hwp - 한글".
                ' Same 20 × 300 ms budget.
                For retry As Integer = 1 To 20
                    hwpWindowHandle = FindWindow(Nothing, "빈 문서 1 - 한글")
                    If hwpWindowHandle <> IntPtr.Zero Then Exit For
                    hwpWindowHandle = FindWindow(Nothing, IO.Path.GetFileName(filePath) & " - 한글")
                    If hwpWindowHandle <> IntPtr.Zero Then Exit For
                    Application.DoEvents()
                    System.Threading.Thread.Sleep(300)
                Next
            End If

            If hwpWindowHandle <> IntPtr.Zero Then
                Dim style As Integer = GetWindowLong(hwpWindowHandle, GWL_STYLE)
                ' Adds WS_CHILD and clears two other style bits so the editor can sit inside the
                ' panel as a child window.
                SetWindowLong(hwpWindowHandle, GWL_STYLE, (style Or WS_CHILD) And Not &HC00000 And Not &H40000)
                SetParent(hwpWindowHandle, pnlHwp.Handle)
                FitHwpToPanel()
                ' The toolbar is raised after reparenting so the embedded window does not cover
                ' it.
                toolPanel.BringToFront()
            End If

        Catch ex As Exception
            EduMsg.Show("파일 열기 실패: " & ex.Message, "HWP 오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Places the embedded window at the panel's client origin at full client size. A zero width or
    ''' height skips the move, for example while the form is minimized.
    ''' </summary>
    Private Sub FitHwpToPanel()
        If hwpWindowHandle = IntPtr.Zero Then Return
        Dim w As Integer = pnlHwp.ClientSize.Width
        Dim h As Integer = pnlHwp.ClientSize.Height
        If w > 0 AndAlso h > 0 Then
            MoveWindow(hwpWindowHandle, 0, 0, w, h, True)
        End If
    End Sub

    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)
        LayoutToolbar()
        FitHwpToPanel()
    End Sub

    ''' <summary>
    ''' Lays out the left buttons from x = 12, right-aligns the close button and stretches the label
    ''' over the gap between them. A 40 px panel gives btnH 28 and btnTop 6; a 30 px panel gives
    ''' Max(24, 18) = 24 and btnTop 3.
    ''' </summary>
    Private Sub LayoutToolbar()
        If toolPanel Is Nothing OrElse toolPanel.Width <= 0 Then Return

        Dim ph As Integer = toolPanel.Height
        Dim btnH As Integer = Math.Max(24, ph - 12)
        Dim btnTop As Integer = (ph - btnH) \ 2
        Dim curX As Integer = 12

        For Each btn As SimpleButton In {btnSaveAs, btnFolder}
            Dim f As Font = btn.Appearance.Font
            If f Is Nothing Then f = btn.Font
            ' Width is measured text width plus 34 px padding; the next button starts 8 px after
            ' this one.
            Dim w As Integer = TextRenderer.MeasureText(btn.Text, f).Width + 34
            btn.SetBounds(curX, btnTop, w, btnH)
            curX += btn.Width + 8
        Next

        Dim closeFont As Font = btnClose.Appearance.Font
        If closeFont Is Nothing Then closeFont = btnClose.Font
        Dim closeWidth As Integer = TextRenderer.MeasureText(btnClose.Text, closeFont).Width + 34
        btnClose.SetBounds(toolPanel.Width - closeWidth - 12, btnTop, closeWidth, btnH)

        Dim xl As Integer = curX + 12
        Dim xr As Integer = btnClose.Left - 12
        ' The label is resized only when the gap is positive; otherwise it keeps its previous
        ' bounds.
        If xr > xl Then lblFileName.SetBounds(xl, btnTop, xr - xl, btnH)
    End Sub

    Private Sub pnlHwp_SizeChanged(sender As Object, e As EventArgs) Handles pnlHwp.SizeChanged
        FitHwpToPanel()
    End Sub

    ''' <summary>
    ''' Layout and fit run again once the form is visible and sizes are settled.
    ''' </summary>
    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        LayoutToolbar()
        FitHwpToPanel()
        toolPanel.BringToFront()
    End Sub

    ' ── 파일명 클릭 → 탐색기에서 파일 선택 열기 ──
    Private Sub lblFileName_Click(sender As Object, e As EventArgs) Handles lblFileName.Click
        OpenContainingFolder()
    End Sub

    Private Sub btnFolder_Click(sender As Object, e As EventArgs) Handles btnFolder.Click
        OpenContainingFolder()
    End Sub

    ''' <summary>
    ''' Drops the extension and everything from the last "(" when it is not the first character,
    ''' then trims. "Report (2).hwp" gives "Report"; "(draft).hwp" stays "(draft)".
    ''' </summary>
    Private Function PrettyTitle(filePath As String) As String
        Dim nameOnly As String = IO.Path.GetFileNameWithoutExtension(filePath)
        Dim paren As Integer = nameOnly.LastIndexOf("("c)
        If paren > 0 Then nameOnly = nameOnly.Substring(0, paren)
        Return nameOnly.Trim()
    End Function

    ''' <summary>
    ''' If the file exists, Explorer opens with it selected; otherwise its folder opens, if that
    ''' exists. Exceptions are swallowed.
    ''' </summary>
    Private Sub OpenContainingFolder()
        Try
            If IO.File.Exists(_currentFilePath) Then
                ' The path is quoted inside the /select argument so paths containing spaces work.
                Process.Start("explorer.exe", "/select,""" & _currentFilePath & """")
            Else
                Dim dir As String = IO.Path.GetDirectoryName(_currentFilePath)
                If IO.Directory.Exists(dir) Then Process.Start("explorer.exe", dir)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' On success it updates the path and titles as OpenFile does and shows a toast. A False result
    ''' or an exception shows an error and leaves the path and titles unchanged.
    ''' </summary>
    Private Sub btnSaveAs_Click(sender As Object, e As EventArgs) Handles btnSaveAs.Click
        If HwpApplication Is Nothing Then Return
        Using dlg As New SaveFileDialog()
            dlg.Filter = "한글 파일 (*.hwp)|*.hwp"
            dlg.FileName = IO.Path.GetFileName(_currentFilePath)
            If dlg.ShowDialog() = DialogResult.OK Then
                Try
                    If Not CType(HwpApplication.SaveAs(dlg.FileName, "HWP", ""), Boolean) Then
                        EduMsg.Show("저장 실패: " & dlg.FileName, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return
                    End If
                    _currentFilePath = dlg.FileName
                    lblFileName.Text = PrettyTitle(dlg.FileName)
                    Me.Text = "한글 편집 - " & IO.Path.GetFileName(dlg.FileName)
                    ShowToast("저장되었습니다", 1500)
                Catch ex As Exception
                    EduMsg.Show("저장 실패: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        End Using
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Teardown order: detach the window from the panel, hide the editor window, clear the
    ''' document, then release the COM object. DoEvents after each step lets the editor process it,
    ''' and each COM call has its own Try so one failure does not skip the rest. The base handler
    ''' always runs last.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        Try
            If hwpWindowHandle <> IntPtr.Zero Then
                SetParent(hwpWindowHandle, IntPtr.Zero)
            End If
            Application.DoEvents()

            If HwpApplication IsNot Nothing Then
                Try : CType(HwpApplication, Object).XHwpWindows.Item(0).Visible = False : Catch : End Try
            End If
            Application.DoEvents()

            If HwpApplication IsNot Nothing Then
                Try : HwpApplication.Clear(1) : Catch : End Try
            End If
            Application.DoEvents()

            If HwpApplication IsNot Nothing Then
                ' ReleaseComObject drops this runtime wrapper's reference; clearing the field
                ' makes later code see no object.
                Try : System.Runtime.InteropServices.Marshal.ReleaseComObject(HwpApplication) : Catch : End Try
                HwpApplication = Nothing
            End If
            hwpWindowHandle = IntPtr.Zero
        Catch
        End Try

        MyBase.OnFormClosing(e)
    End Sub

    ''' <summary>
    ''' Builds a temporary 280×44 panel, centred horizontally and 90 px above the client bottom. An
    ''' 800 px-wide client gives left = (800 − 280) \ 2 = 260.
    ''' </summary>
    Private Sub ShowToast(msg As String, Optional durationMs As Integer = 1500)
        Dim toastW As Integer = 280
        Dim toastH As Integer = 44
        Dim toast As New Panel()
        toast.Size = New Size(toastW, toastH)
        toast.BackColor = Color.FromArgb(50, 50, 55)
        toast.Location = New Point((Me.ClientSize.Width - toastW) \ 2, Me.ClientSize.Height - 90)

        Dim iconLbl As New Label()
        iconLbl.Text = Convert.ToChar(&H2713)
        iconLbl.Font = New Font("맑은 고딕", 13.0F)
        iconLbl.ForeColor = Color.FromArgb(100, 220, 130)
        iconLbl.Size = New Size(32, toastH)
        iconLbl.TextAlign = ContentAlignment.MiddleCenter
        iconLbl.Location = New Point(8, 0)

        Dim textLbl As New Label()
        textLbl.Text = msg
        textLbl.Font = New Font("맑은 고딕", 9.5F)
        textLbl.ForeColor = Color.FromArgb(210, 215, 220)
        textLbl.Location = New Point(40, 0)
        textLbl.Size = New Size(toastW - 48, toastH)
        textLbl.TextAlign = ContentAlignment.MiddleLeft

        toast.Controls.Add(iconLbl)
        toast.Controls.Add(textLbl)
        Me.Controls.Add(toast)
        toast.BringToFront()

        ' A WinForms timer ticks on the UI thread, so its handler may remove controls. It stops
        ' and disposes itself on the first tick, so the toast stays for durationMs and then is
        ' removed.
        Dim timer As New System.Windows.Forms.Timer()
        timer.Interval = durationMs
        AddHandler timer.Tick, Sub()
                                   timer.Stop()
                                   timer.Dispose()
                                   Me.Controls.Remove(toast)
                                   toast.Dispose()
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>
    ''' Makes sure the HKCU automation key and its Modules subkey exist. The module value is written
    ''' only when the DLL is present in the application base directory; all errors are swallowed.
    ''' </summary>
    Private Sub HwpRegAuto()
        Try
            Dim key As Microsoft.Win32.RegistryKey
            key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\HNC\HwpAutomation", True)
            If key Is Nothing Then key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\HNC\HwpAutomation")
            ' CreateSubKey opens or creates the subkey, and Using closes it at once because only
            ' its existence matters.
            Using modulesKey As Microsoft.Win32.RegistryKey = key.CreateSubKey("Modules")
            End Using
            key.Close()
            key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\HNC\HwpAutomation\Modules", True)
            If key IsNot Nothing Then
                Dim dllPath As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "hwpcheckerauto.dll")
                If IO.File.Exists(dllPath) Then key.SetValue("FilePathCheckerModuleExample", dllPath)
                key.Close()
            End If
        Catch
        End Try
    End Sub

End Class
End Namespace
