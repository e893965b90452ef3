' Hands out connection strings for the main, file and tuk databases, but only when a per-user
' registry flag enables direct access; otherwise each property returns ConnDead. Addresses come
' from a lazily loaded, cached ini file, and the flag is read once and cached. Each disabled
' access is logged to a file once per purpose and caller.
Imports Microsoft.Win32


'================================================================================================
' ★ LegacyWebDb — DB 접속문자열 창구
'   - Conn      : lanlenix_new (메인)
'   - ConnFile  : lanlenix      (자료실)
'   - ConnFull  : 메인 + utf8mb4, command timeout 8
'   - ConnTuk   : lanlenixtuk3 (특별실·전담)
'   • 직결이 꺼져 있으면 빈 접속문자열을 돌려주고, 부른 위치를 직결경고.log 에 남김
'================================================================================================
Public Module LegacyWebDb

    ''' <summary>
    ''' Returned whenever direct access is off or the ini has no usable entry for a name, so callers
    ''' always get a non-empty string.
    ''' </summary>
    Private Const ConnDead As String = "server=127.0.0.1;port=9;database=off;uid=off;pwd=off;Connection Timeout=1"

    ''' <summary>
    ''' Filled once by 직결설정 and never reloaded, so ini edits take effect only after a restart.
    ''' </summary>
    Private _ini As Dictionary(Of String, String) = Nothing
    Private ReadOnly _iniLock As New Object()
    ''' <summary>
    ''' -1 means not yet read; 0 or 1 afterwards.
    ''' </summary>
    Private _allow As Integer = -1
    ''' <summary>
    ''' Keys are "purpose|Class.Method", so each pair is written to the log at most once per
    ''' process.
    ''' </summary>
    Private ReadOnly _알린곳 As New HashSet(Of String)

    Private Function 직결설정() As Dictionary(Of String, String)
        SyncLock _iniLock
        If _ini IsNot Nothing Then Return _ini
        _ini = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Try
            Dim 경로 As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "LanleNix", "directdb.ini")
            ' A missing file still caches an empty dictionary, so every name then falls back to
            ' ConnDead.
            If Not IO.File.Exists(경로) Then Return _ini
            For Each 줄 As String In IO.File.ReadAllLines(경로)
                Dim t As String = 줄.Trim()
                If t = "" OrElse t.StartsWith("#") Then Continue For
                Dim eq As Integer = t.IndexOf("="c)
                ' Lines with no "=" or a leading "=" are skipped; a repeated key keeps its last
                ' value, and keys match case-insensitively.
                If eq <= 0 Then Continue For
                _ini(t.Substring(0, eq).Trim()) = t.Substring(eq + 1).Trim()
            Next
        Catch
        End Try
        Return _ini
        End SyncLock
    End Function

    Private Function 직결주소(이름 As String) As String
        Dim d As Dictionary(Of String, String) = 직결설정()
        Dim 값 As String = Nothing
        ' An empty value counts as missing and also yields ConnDead.
        If d.TryGetValue(이름, 값) AndAlso 값 <> "" Then Return 값
        Return ConnDead
    End Function

    Public Function 직결허용() As Boolean
        If _allow < 0 Then
            Dim a As Integer = 0
            Try
                Dim v As Object = Registry.GetValue("HKEY_CURRENT_USER\Software\LanleNix\Main", "DirectDb", "")
                ' Only the exact text "1" enables direct access; a missing value or a read error
                ' leaves it off.
                If v IsNot Nothing AndAlso v.ToString() = "1" Then a = 1
            Catch
            End Try
            _allow = a
        End If
        Return _allow = 1
    End Function

    Private Sub 직결경고(용도 As String)
        If 직결허용() Then Return
        Try
            Dim 보낸이 As String = ""
            Dim key As String
            Try
                ' Skipping 2 frames drops this method and the property getter that called it, so
                ' the scan starts at that getter's caller.
                Dim sf As New Diagnostics.StackTrace(2, False)
                Dim 끝 As Integer = Math.Min(6, sf.FrameCount - 1)
                For i As Integer = 0 To 끝
                    Dim m As Reflection.MethodBase = sf.GetFrame(i)?.GetMethod()
                    If m Is Nothing Then Continue For
                    Dim tn As Type = m.DeclaringType
                    ' Skips the module's own frames, e.g. the ConnFull getter when the call came
                    ' through Conn.
                    If tn Is Nothing OrElse tn.Name = "LegacyWebDb" Then Continue For
                    ' Access from a constructor or static initializer is not logged at all.
                    If m.Name = ".cctor" OrElse m.Name = ".ctor" Then Return
                    Dim cls As String = tn.Name
                    Dim nm As String = m.Name
                    ' Compiler-generated closure classes are replaced by their enclosing type's
                    ' name.
                    If cls.StartsWith("_Closure$") OrElse cls.Contains("VB$") Then
                        Dim outer As Type = tn.DeclaringType
                        If outer IsNot Nothing Then
                            cls = outer.Name
                        Else
                            cls = "(람다)"
                        End If
                    End If
                    If nm.StartsWith("_Lambda$") OrElse nm.Contains("VB$") Then nm = "(람다 안)"
                    보낸이 = cls & "." & nm
                    Exit For
                Next
            Catch
            End Try
            If 보낸이 = "" Then 보낸이 = "(어디서 불렀는지 못 찾음)"
            ' The key and the log line use 용도, which names the database that was requested.
            key = 용도 & "|" & 보낸이
            SyncLock _알린곳
                If _알린곳.Contains(key) Then Return
                _알린곳.Add(key)
            End SyncLock
            ' Any failure here, including writing the log, is swallowed so a property read never
            ' throws.
            IO.File.AppendAllText(IO.Path.Combine(Application.StartupPath, "직결경고.log"), DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & "  직결 접속 꺼짐(서버 경유로 바꿔야 하는 자리) — " & 보낸이 & " · " & 용도 & Environment.NewLine, System.Text.Encoding.UTF8)
        Catch
        End Try
    End Sub

    Public ReadOnly Property Conn As String
        Get
            직결경고("lanlenix_new")
            ' 직결허용 is checked again here because 직결경고 only logs and does not decide the return
            ' value.
            Return If(직결허용(), 직결주소("main"), ConnDead)
        End Get
    End Property

    Public ReadOnly Property ConnFile As String
        Get
            직결경고("lanlenix(자료실)")
            Return If(직결허용(), 직결주소("file"), ConnDead)
        End Get
    End Property

    Public ReadOnly Property ConnFull As String
        Get
            ' This goes through Conn, so it is logged as "lanlenix_new". When direct access is
            ' off, the options are appended to ConnDead.
            Return Conn & ";CharacterSet=utf8mb4;default command timeout=8"
        End Get
    End Property

    '★ 특별실·전담
    Public ReadOnly Property ConnTuk As String
        Get
            직결경고("lanlenixtuk3(특별실·전담)")
            ' Same pattern as Conn, reading the "tuk" ini entry.
            Return If(직결허용(), 직결주소("tuk"), ConnDead)
        End Get
    End Property

End Module
