' Shared helpers for a Windows Forms program. They read and write the per-user
' FEATURE_BROWSER_EMULATION registry values, let a borderless window be dragged or resized through
' two user32 calls, wait while still pumping messages, check for an EdgeUpdate client key, map
' selection strings to a page address, and test whether a character is a Hangul syllable. The
' browser helpers build on one another: SetBrowserVersion(File) reads the installed major version
' through GetIEVersion, maps it to a VersionInfo and hands it to the two-argument overload.
' GetBrowserVersion and IsBrowserSet read that value back. Being module members, xDataS and xWeek
' are one shared instance visible to the whole program.
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Public Module Module_App
	''' <summary>
	''' Read from HKEY_LOCAL_MACHINE by GetIEVersion, so the result reflects the machine-wide
	''' install.
	''' </summary>
	Private Const InternetExplorerRootKey As String = "Software\Microsoft\Internet Explorer"
    ''' <summary>
    ''' Per-user key, opened under HKEY_CURRENT_USER by the get and set helpers. Each value name is
    ''' a file name and each DWORD is a VersionInfo number.
    ''' </summary>
    Private Const BrowserEmulationKey As String = "Software\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION"
    ''' <summary>
    ''' Created when the module is first touched and shared by every caller; anything stored in it
    ''' lives for the rest of the process.
    ''' </summary>
    Public xDataS As New Class_Data
    ''' <summary>
    ''' Plain value type with two string fields; copies made by assignment are independent of each
    ''' other.
    ''' </summary>
    Public Structure UserInfos
        Public xName As String
        Public xApply As String
    End Structure
    ''' <summary>
    ''' Declared with IntPtr parameters, so callers passing Integer values rely on VB converting
    ''' them at the call site. The return value is whatever the target window procedure answers.
    ''' </summary>
    <DllImport("User32", CharSet:=CharSet.Auto, SetLastError:=True)> Public Function SendMessage(ByVal HWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer
    End Function
    ''' <summary>
    ''' Ends any mouse capture held by a window in this thread, which xDrag and xResize need before
    ''' handing the button press to the window.
    ''' </summary>
    <DllImport("user32", CharSet:=CharSet.Auto, SetLastError:=True)> Public Function ReleaseCapture() As Integer
    End Function
    ''' <summary>
    ''' Seven one-character entries ordered Sunday through Saturday. A DayOfWeek value cast to
    ''' Integer (Sunday = 0) therefore indexes the matching entry directly.
    ''' </summary>
    Public xWeek() As String = New String() {"일", "월", "화", "수", "목", "금", "토"}

    ''' <summary>
    ''' Returns only the major version as an integer, or 0 when the key, both values or a parsable
    ''' prefix is missing, or when anything throws.
    ''' </summary>
    Public Function GetIEVersion() As Integer
        Dim ret As Integer = 0
        Try
            ' OpenSubKey returns Nothing rather than throwing when the key is absent, hence the
            ' check below.
            Using regkey As RegistryKey = Registry.LocalMachine.OpenSubKey(InternetExplorerRootKey)
            If regkey IsNot Nothing Then
                ' svcVersion is tried first; Version is read only when svcVersion is absent
                ' (Nothing).
                Dim value As Object = If(regkey.GetValue("svcVersion"), regkey.GetValue("Version"))
                If value IsNot Nothing Then
                    Dim strVersion As String = value.ToString()
                    ' Everything before the first dot is the major version. For example
                    ' "11.0.19041" gives "11" and then 11. A value with no dot leaves ret at 0.
                    Dim index As Integer = strVersion.IndexOf(".")
                    If index <> -1 Then
                        ' On a non-numeric prefix, TryParse sets ret to 0, so the function still
                        ' returns 0.
                        Integer.TryParse(strVersion.Substring(0, index), ret)
                    End If
                End If
            End If
            End Using
        Catch
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Numbers written as DWORDs under the emulation key. Default (0) is never written:
    ''' SetBrowserVersion deletes the value instead, so 0 means "no entry".
    ''' </summary>
    Public Enum VersionInfo As Integer
        [Default] = 0
        Version7 = 7000
        Version8 = 8000
        Version8Standards = 8888
        Version9 = 9000
        Version9Standards = 9999
        Version10 = 10000
        Version10Standards = 10001
        Version11 = 11000
        Version11Edge = 11001
    End Enum

    ''' <summary>
    ''' Returns the stored number for the value name File as a VersionInfo, or Default when the key
    ''' or value is missing or any step throws.
    ''' </summary>
    Public Function GetBrowserVersion(ByVal File As String) As VersionInfo
        Dim ret As VersionInfo = VersionInfo.Default
        Try
            ' The key is opened with write access even though it is only read here; if that open
            ' throws, the Catch turns it into Default.
            Using regkey As RegistryKey = Registry.CurrentUser.OpenSubKey(BrowserEmulationKey, True)
            If regkey IsNot Nothing Then
                Dim value As Object = regkey.GetValue(File)
                If value IsNot Nothing Then
                    ' CType to an enum does not check membership, so a stored number outside
                    ' VersionInfo comes back unchanged, for example 12345 stays 12345.
                    ret = CType(Convert.ToInt32(value), VersionInfo)
                End If
            End If
            End Using
        Catch
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' True for any nonzero stored number, including numbers outside VersionInfo. A missing value,
    ''' a stored 0 or a read failure all give False.
    ''' </summary>
    Public Function IsBrowserSet(ByVal File As String) As Boolean
        Return GetBrowserVersion(File) <> 0
    End Function

    ''' <summary>
    ''' Writes Info as a DWORD under the value name File, or removes that value when Info is
    ''' Default. Returns True only when the write or delete finished without an exception.
    ''' </summary>
    Public Function SetBrowserVersion(ByVal File As String, ByVal Info As VersionInfo) As Boolean
        Dim ret As Boolean = False
        Try
            Using regkey As RegistryKey = Registry.CurrentUser.CreateSubKey(BrowserEmulationKey)
            ' The key is created when FEATURE_BROWSER_EMULATION does not exist for this user.
            ' Any exception gives False.
            If regkey IsNot Nothing Then
                If Info <> VersionInfo.Default Then
                    regkey.SetValue(File, CInt(Info), RegistryValueKind.DWord)
                Else
                    ' The False argument makes deleting an absent value a no-op, so resetting an
                    ' unset entry still returns True.
                    regkey.DeleteValue(File, False)
                End If
                ret = True
            End If
            End Using
        Catch
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Chooses the emulation number from the installed major version and stores it. For example,
    ''' version 10 writes 10000, 11 or above writes 11001, and 0 (version unreadable) falls to Case
    ''' Else and writes 7000.
    ''' </summary>
    Public Function SetBrowserVersion(ByVal File As String) As Boolean
        Dim version As Integer = GetIEVersion()
        Dim value As VersionInfo
        ' Checked before the Select so that every version from 11 upward maps to Version11Edge,
        ' not only 11 itself.
        If 11 <= version Then
            value = VersionInfo.Version11Edge
        Else
            Select Case version
                Case 10
                    value = VersionInfo.Version10
                    Exit Select
                Case 9
                    value = VersionInfo.Version9
                    Exit Select
                Case 8
                    value = VersionInfo.Version8
                    Exit Select
                ' Covers 7 and below as well as 0, which GetIEVersion returns on any failure.
                Case Else
                    value = VersionInfo.Version7
                    Exit Select
            End Select
        End If
        Return SetBrowserVersion(File, value)
    End Function

    ''' <summary>
    ''' Called from a mouse-down handler with the window handle. Releasing capture first and then
    ''' sending the window a button-down message lets the system's own move loop take over the
    ''' mouse.
    ''' </summary>
    Public Sub xDrag(ByVal Handle As Integer)

        Dim xValue As Integer

        ReleaseCapture()
        ' The message number and hit-test argument here are what set this apart from xResize; the
        ' return value is kept in xValue and not read.
        xValue = SendMessage(Handle, &HA1, 2, 0)

    End Sub

    ''' <summary>
    ''' Same sequence as xDrag with a different hit-test argument, so the system starts a sizing
    ''' loop instead of a move.
    ''' </summary>
    Public Sub xResize(ByVal Handle As Integer)

        Dim xValue As Integer

        ReleaseCapture()
        xValue = SendMessage(Handle, &HA1, 17, 0)

    End Sub

    ''' <summary>
    ''' DelayTime is in milliseconds because it is compared with TotalMilliseconds; Delay(500)
    ''' returns once more than 500 ms have passed.
    ''' </summary>
    Public Sub Delay(ByVal DelayTime As Single)

        ' Wall-clock time from Now is used, so changing the system clock during the wait lengthens
        ' or shortens it.
        Dim StartTime As Date = Now()
        ' The test runs before each pass. A negative DelayTime returns at once, while 0 still
        ' loops until at least some time has elapsed.
        Do Until Now.Subtract(StartTime).TotalMilliseconds > DelayTime
            ' Pumping messages keeps the UI responsive but spins the CPU, and it lets other event
            ' handlers, including re-entrant calls into this code, run during the wait.
            Application.DoEvents()
        Loop
    End Sub
    
    ''' <summary>
    ''' Returns True exactly when the EdgeUpdate client key in the path can be opened under
    ''' HKEY_LOCAL_MACHINE; the path differs only in the WOW6432Node segment used on 64-bit systems.
    ''' </summary>
    Public Function IsEdge() As Boolean
        Dim strRegistryKey As String
        If Environment.Is64BitOperatingSystem = True Then
            Try
                Using regkey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\WOW6432Node\Microsoft\EdgeUpdate\Clients\{F3017226-FE2A-4295-8BDF-00C3A9A7E4C5}")
                    ' OpenSubKey gives Nothing for a missing key, and reading Name from Nothing
                    ' throws. That exception is what turns a missing key into False below.
                    strRegistryKey = regkey.Name
                End Using
                Return True
            Catch
                Return False
            End Try
        Else
            Try
                Using regkey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\EdgeUpdate\Clients\{F3017226-FE2A-4295-8BDF-00C3A9A7E4C5}")
                    ' Same missing-key-to-exception route as in the 64-bit branch.
                    strRegistryKey = regkey.Name
                End Using
                Return True
            Catch
                Return False
            End Try
        End If
    End Function
    ''' <summary>
    ''' Has no As clause, so its declared return type is Object. Callers get a String inside it: a
    ''' page address, or an empty string when no branch matches or an exception occurs.
    ''' </summary>
    Function TestSite(ByVal 학년 As String, ByVal 학기 As String, ByVal 교과 As String, ByVal 검인정출판 As String, ByVal 검인정세부 As String)
        Dim Output As String = ""
        ' 검인정세부 is not required here; an empty one only affects the cases that test it. With Or,
        ' every comparison is evaluated, which is harmless for strings.
        If 학년 = "" Or 학기 = "" Or 교과 = "" Or 검인정출판 = "" Then
            TestSite = ""
            Exit Function
        End If
        Try
            ' InStr returns a 1-based position or 0, so > 0 means "contains". The publisher groups
            ' are tested in order, and a value matching this first group never reaches the later
            ' group.
            If InStr(검인정출판, "비상") > 0 Or InStr(검인정출판, "Viva") > 0 Then
                ' Here 학년 is compared as an exact string, so "3" matches but " 3" or "03" does
                ' not; any 학년 outside the handled ones leaves Output empty.
                If 학년 = "3" Then
                    ' 학기 must equal "1학기" or "2학기" exactly; any other text leaves Output empty.
                    If 학기 = "1학기" Then
                        Select Case 교과
                            Case "사"
                                ' 검인정세부 picks between two addresses. "설" is tested before "김", so
                                ' text containing both takes the first address, and text
                                ' containing neither leaves Output empty.
                                If Strings.InStr(검인정세부, "설") > 0 Then
                                    Output = "https://e.vivasam.com/textbook/list?textbookCd=106347&class1Cd=20102268&periodId=104827&term=108001&contGroup=3"
                                ElseIf Strings.InStr(검인정세부, "김") > 0 Then
                                    Output = "https://e.vivasam.com/textbook/list?textbookCd=106345&term=108001&contGroup=3"
                                End If
                            Case "수"
                                Output = "https://e.vivasam.com/textbook/list?textbookCd=106343&class1Cd=20102247&periodId=104674&term=108001&contGroup=3"
                            Case "과"
                                Output = "https://e.vivasam.com/textbook/list?textbookCd=106349&term=108001&contGroup=3"
                        End Select
                    ElseIf 학기 = "2학기" Then
                        Select Case 교과
                            Case "사"
                                If Strings.InStr(검인정세부, "설") > 0 Then
                                    Output = "https://e.vivasam.com/textbook/list?textbookCd=106359&class1Cd=20102313&periodId=105364&term=108002&contGroup=3"
                                ElseIf Strings.InStr(검인정세부, "김") > 0 Then
                                    Output = "https://e.vivasam.com/textbook/list?textbookCd=106357&term=108002&contGroup=3"
                                End If
                            Case "수"
                                Output = "https://e.vivasam.com/textbook/list?textbookCd=106355&class1Cd=20102291&periodId=105204&term=108002&contGroup=3"
                            Case "과"
                                Output = "https://e.vivasam.com/textbook/list?textbookCd=106361&class1Cd=20102319&periodId=105114&term=108002&contGroup=3"
                        End Select
                    End If
                ElseIf 학년 = "4" Then
                    If 학기 = "1학기" Then
                        Select Case 교과
                            Case "사"
                                If Strings.InStr(검인정세부, "설") > 0 Then
                                    Output = "https://e.vivasam.com/textbook/list?textbookCd=106348&class1Cd=20102270&periodId=104845&term=108001&contGroup=3"
                                ElseIf Strings.InStr(검인정세부, "김") > 0 Then
                                    Output = "https://e.vivasam.com/textbook/list?textbookCd=106346&term=108001&contGroup=3"
                                End If
                            Case "수"
                                Output = "https://e.vivasam.com/textbook/list?textbookCd=106344&class1Cd=20102254&periodId=104713&term=108001&contGroup=3"
                            Case "과"
                                Output = "https://e.vivasam.com/textbook/list?textbookCd=106350&class1Cd=20102278&periodId=104910&term=108001&contGroup=3"
                        End Select
                    ElseIf 학기 = "2학기" Then
                        Select Case 교과
                            Case "사"
                                If Strings.InStr(검인정세부, "설") > 0 Then
                                    Output = "https://e.vivasam.com/textbook/list?textbookCd=106360&class1Cd=20102316&periodId=105327&term=108002&contGroup=3"
                                ElseIf Strings.InStr(검인정세부, "김") > 0 Then
                                    Output = "https://e.vivasam.com/textbook/list?textbookCd=106358&class1Cd=20102310&periodId=105398&term=108002&contGroup=3"
                                End If
                            Case "수"
                                Output = "https://e.vivasam.com/textbook/list?textbookCd=106356&class1Cd=20102299&periodId=105267&term=108002&contGroup=3"
                            Case "과"
                                Output = "https://e.vivasam.com/textbook/list?textbookCd=106362&class1Cd=20102324&periodId=105172&term=108002&contGroup=3"
                        End Select
                    End If
                ElseIf 학년 = "5" Then
                    If 학기 = "1학기" Then
                        Select Case 교과
                            Case "사"
                                If Strings.InStr(검인정세부, "설") > 0 Then
                                    Output = "https://e.vivasam.com/textbook/list?textbookCd=106367&class1Cd=20102348&periodId=105478&term=108001&contGroup=3"
                                ElseIf Strings.InStr(검인정세부, "김") > 0 Then
                                    Output = "https://e.vivasam.com/textbook/list?textbookCd=106365&term=108001&contGroup=3"
                                End If
                            Case "수"
                                Output = "https://e.vivasam.com/textbook/list?textbookCd=106363&class1Cd=20102328&periodId=105693&term=108001&contGroup=3"
                            Case "과"
                                Output = "https://e.vivasam.com/textbook/list?textbookCd=106369&class1Cd=20102353&periodId=105605&term=108001&contGroup=3"
                        End Select
                    ElseIf 학기 = "2학기" Then
                        ' Every case in this 학기 assigns an empty string, so it returns the same
                        ' result as an unmatched combination.
                        Select Case 교과
                            Case "사"
                                If Strings.InStr(검인정세부, "설") > 0 Then
                                    Output = ""
                                ElseIf Strings.InStr(검인정세부, "김") > 0 Then
                                    Output = ""
                                End If
                            Case "수"
                                Output = ""
                            Case "과"
                                Output = ""
                        End Select
                    End If
                End If
                ' This is a separate If rather than part of the ElseIf chain above. Because 학년
                ' equals only one string, the outcome is the same as an ElseIf.
                If 학년 = "6" Then
                    If 학기 = "1학기" Then
                        Select Case 교과
                            Case "사"
                                If Strings.InStr(검인정세부, "설") > 0 Then
                                    Output = "https://e.vivasam.com/textbook/list?textbookCd=106368&class1Cd=20102350&periodId=105532&term=108001&contGroup=3"
                                ElseIf Strings.InStr(검인정세부, "김") > 0 Then
                                    Output = "https://e.vivasam.com/textbook/list?textbookCd=106366&term=108001&contGroup=3"
                                End If
                            Case "수"
                                Output = "https://e.vivasam.com/textbook/list?textbookCd=106364&class1Cd=20102336&periodId=105745&term=108001&contGroup=3"
                            Case "과"
                                Output = "https://e.vivasam.com/textbook/list?textbookCd=106370&class1Cd=20102358&periodId=105653&term=108001&contGroup=3"
                        End Select
                    ElseIf 학기 = "2학기" Then
                        Select Case 교과
                            Case "사"
                                If Strings.InStr(검인정세부, "설") > 0 Then
                                    Output = ""
                                ElseIf Strings.InStr(검인정세부, "김") > 0 Then
                                    Output = ""
                                End If
                            Case "수"
                                Output = ""
                            Case "과"
                                Output = ""
                        End Select
                    End If
                End If
            ElseIf Strings.InStr(검인정출판, "두클") > 0 Then
                If 학년 = "1" Then
                    If 학기 = "1학기" Then
                        Select Case 교과
                            Case "국"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=3720"
                            Case "수"
                                Output = "http://ele.douclass.com/ele/book.donga?categoryId=3724"
                        End Select
                    ElseIf 학기 = "2학기" Then
                        Select Case 교과
                            Case "국"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=3722"
                            Case "수"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=3725"
                        End Select
                    End If
                ElseIf 학년 = "2" Then
                    If 학기 = "1학기" Then
                        Select Case 교과
                            Case "국"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=3732"
                            Case "수"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=3736"
                        End Select
                    ElseIf 학기 = "2학기" Then
                        Select Case 교과
                            Case "국"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=3734"
                            Case "수"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=3737"
                        End Select
                    End If
                ElseIf 학년 = "3" Then
                    If 학기 = "1학기" Then
                        Select Case 교과
                            Case "국"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=3744"
                            Case "사"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=12187"
                            Case "수"
                                ' From this 학년 on, the 수 case chooses by 검인정세부: "박" is checked
                                ' before "안". Neither leaves Output empty, and an empty 검인정세부
                                ' matches neither.
                                If Strings.InStr(검인정세부, "박") > 0 Then
                                    Output = "http://ele.douclass.com/ele/examdata/list.donga?book=12183"
                                ElseIf Strings.InStr(검인정세부, "안") > 0 Then
                                    Output = "http://ele.douclass.com/ele/examdata/list.donga?book=12185"
                                End If
                            Case "과"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=12189"
                            Case "영"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=3754"
                            Case "음"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=3755"
                        End Select
                    ElseIf 학기 = "2학기" Then
                        Select Case 교과
                            Case "국"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=3746"
                            Case "사"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=12188"
                            Case "수"
                                If Strings.InStr(검인정세부, "박") > 0 Then
                                    Output = "http://ele.douclass.com/ele/examdata/list.donga?book=12184"
                                ElseIf Strings.InStr(검인정세부, "안") > 0 Then
                                    Output = "http://ele.douclass.com/ele/examdata/list.donga?book=12186"
                                End If
                            Case "과"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=12190"
                            Case "영"
                                ' These cases assign an empty string, so the caller cannot tell
                                ' them apart from a combination that is not handled.
                                Output = ""
                            Case "음"
                                Output = ""
                        End Select
                    End If
                ElseIf 학년 = "4" Then
                    If 학기 = "1학기" Then
                        Select Case 교과
                            Case "국"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=3759"
                            Case "사"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=12195"
                            Case "수"
                                If Strings.InStr(검인정세부, "박") > 0 Then
                                    Output = "http://ele.douclass.com/ele/examdata/list.donga?book=12191"
                                ElseIf Strings.InStr(검인정세부, "안") > 0 Then
                                    Output = "http://ele.douclass.com/ele/examdata/list.donga?book=12193"
                                End If
                            Case "과"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=12197"
                            Case "영"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=3769"
                            Case "음"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=3770"
                        End Select
                    ElseIf 학기 = "2학기" Then
                        Select Case 교과
                            Case "국"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=3761"
                            Case "사"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=12196"
                            Case "수"
                                If Strings.InStr(검인정세부, "박") > 0 Then
                                    Output = "http://ele.douclass.com/ele/examdata/list.donga?book=12192"
                                ElseIf Strings.InStr(검인정세부, "안") > 0 Then
                                    Output = "http://ele.douclass.com/ele/examdata/list.donga?book=12194"
                                End If
                            Case "과"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=12198"
                            Case "영"
                                Output = ""
                            Case "음"
                                Output = ""
                        End Select
                    End If
                ElseIf 학년 = "5" Then
                    ' Trace: 학년 "5", 학기 "1학기", 교과 "수" and 검인정세부 containing "안" skip the "박" test
                    ' and take the address in the ElseIf below. The same inputs with 학기 "2학기"
                    ' return an empty string.
                    If 학기 = "1학기" Then
                        Select Case 교과
                            Case "국"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=3774"
                            Case "사"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=15127"
                            Case "수"
                                If Strings.InStr(검인정세부, "박") > 0 Then
                                    Output = "http://ele.douclass.com/ele/examdata/list.donga?book=15125"
                                ElseIf Strings.InStr(검인정세부, "안") > 0 Then
                                    Output = "http://ele.douclass.com/ele/examdata/list.donga?book=15027"
                                End If
                            Case "과"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=15126"
                            Case "영"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=3785"
                            Case "음"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=3770"
                            Case "실"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=3788"
                        End Select
                    ElseIf 학기 = "2학기" Then
                        ' Here only 국 yields an address; every other case, including the 검인정세부
                        ' checks under 수, assigns an empty string.
                        Select Case 교과
                            Case "국"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=3776"
                            Case "사"
                                Output = ""
                            Case "수"
                                If Strings.InStr(검인정세부, "박") > 0 Then
                                    Output = ""
                                ElseIf Strings.InStr(검인정세부, "안") > 0 Then
                                    Output = ""
                                End If
                            Case "과"
                                Output = ""
                            Case "영"
                                Output = ""
                            Case "음"
                                Output = ""
                            Case "실"
                                Output = ""
                        End Select
                    End If
                ElseIf 학년 = "6" Then
                    If 학기 = "1학기" Then
                        Select Case 교과
                            Case "국"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=3790"
                            Case "사"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=15132"
                            Case "수"
                                If Strings.InStr(검인정세부, "박") > 0 Then
                                    Output = "http://ele.douclass.com/ele/examdata/list.donga?book=15130"
                                ElseIf Strings.InStr(검인정세부, "안") > 0 Then
                                    Output = "http://ele.douclass.com/ele/examdata/list.donga?book=15058"
                                End If
                            Case "과"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=15131"
                            Case "영"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=3800"
                            Case "음"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=3801"
                            Case "실"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=3804"
                        End Select
                    ElseIf 학기 = "2학기" Then
                        ' As with 학년 "5", only 국 yields an address in this 학기.
                        Select Case 교과
                            Case "국"
                                Output = "http://ele.douclass.com/ele/examdata/list.donga?book=3792"
                            Case "사"
                                Output = ""
                            Case "수"
                                If Strings.InStr(검인정세부, "박") > 0 Then
                                    Output = ""
                                ElseIf Strings.InStr(검인정세부, "안") > 0 Then
                                    Output = ""
                                End If
                            Case "과"
                                Output = ""
                            Case "영"
                                Output = ""
                            Case "음"
                                Output = ""
                            Case "실"
                                Output = ""
                        End Select
                    End If
                End If
            End If
            ' Output starts as an empty string, so any path that assigns nothing returns an empty
            ' string.
            TestSite = Output
        Catch ex As Exception
            TestSite = ""
        End Try
    End Function
    ''' <summary>
    ''' True when c lies in the range from 가 through 힣, both ends included. The one-character string
    ''' literals are converted to Char for the comparison.
    ''' </summary>
    Public Function IsHangul(ByVal c As Char) As Boolean
        Try
            ' And evaluates both comparisons, which has no side effect here. Nothing in the
            ' comparison is expected to throw, so the Catch does not change the result.
            If c >= "가" And c <= "힣" Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception

        End Try

    End Function
    
End Module
