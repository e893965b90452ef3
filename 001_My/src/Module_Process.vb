' Holds install-time helpers for the server: one module of constants and process routines, and one
' of current-user registry helpers. ProcessKill shuts the server down in a fixed order: stop the
' Windows service, run the service executable with -uninstall, pause, then kill any leftover
' service and manager processes by name. RegisterFirewall and UnRegisterFirewall build a netsh
' command line and feed it to a hidden cmd.exe through standard input. The registry functions open
' or create a key under HKEY_CURRENT_USER on each call and turn exceptions into a default or
' False, except hwpReg, which lets them propagate.
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.Web.Script.Serialization
Imports System.ServiceProcess

Module Module_Process

    Public Const ProgramVersion As String = "2.1.0.0"
    Public Const ProgramCompany As String = "LanlenixInfo"
    Public Const ProgramSite As String = "www.lanlenix.co.kr"
    Public Const ProgramName As String = "이지에듀 메신저 서버"
    Public Const LinkGroup As String = "이지에듀 메신저 서버"
    Public Const LinkName As String = "이지에듀 메신저 서버"
    Public Const ProgramFolder As String = "LanlenixTogetherServer"
    Public Const ProgramFile As String = "LanlenixTogetherServerManager.exe"
    ''' <summary>
    ''' ServiceName is what ServiceController looks up, while ServiceFile and ProgramFile become
    ''' process names once ProcessKill strips their extension.
    ''' </summary>
    Public Const ServiceName As String = "LanlenixTogetherServer"
    Public Const ServiceFile As String = "LanlenixTogetherServer.exe"
    Public Const FileWallFile As String = "LanlenixTogetherServer.exe"

    Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Private Declare Function ReleaseCapture Lib "user32" () As Integer

    Public Isinstall As Boolean = True

    ''' <summary>
    ''' Busy-waits while pumping window messages so the UI keeps repainting; DelayTime is in
    ''' milliseconds and the loop ends once elapsed time exceeds it, so zero or a negative value
    ''' returns almost at once.
    ''' </summary>
    Public Sub Delay(DelayTime As Single)
        Dim endTime As Date = Now
        Do Until Now.Subtract(endTime).TotalMilliseconds > DelayTime
            Application.DoEvents()
        Loop
    End Sub

    ''' <summary>
    ''' Every step sits in its own empty Catch, so a missing service, a missing executable or a
    ''' process that already exited never stops the later steps.
    ''' </summary>
    Public Sub ProcessKill()
        If ServiceName.Length > 0 Then
            Try
                ' Reading Status on a service that is not installed throws, which the Catch below
                ' absorbs and skips straight to the executable steps.
                Using sikService As ServiceController = New ServiceController(ServiceName)

                If sikService.Status = ServiceControllerStatus.Running Then
                    sikService.Stop()

                    Dim timeoutvalue As New TimeSpan(0, 0, 20)
                    ' WaitForStatus throws after 20 seconds if the service has not stopped; that
                    ' exception is also swallowed.
                    sikService.WaitForStatus(ServiceControllerStatus.Stopped, timeoutvalue)
                End If

                End Using

            Catch
            End Try
        End If

        If ServiceFile.Length > 0 Then
            Try
                System.Diagnostics.Process.Start(My.Computer.FileSystem.SpecialDirectories.ProgramFiles & ".\LanlenixTogetherServer\LanlenixTogetherServer.exe", "-uninstall")
            Catch
            End Try

            ' Gives the uninstall run half a second before processes are looked up and killed.
            Module_Process.Delay(500)


            Try
                Dim process_name As String = ""

                ' InStrRev gives the 1-based position of the last dot, so "abc.exe" yields 4 and
                ' Mid keeps the first 3 characters, "abc", matching Process.ProcessName, which
                ' carries no extension.
                process_name = Mid(ServiceFile, 1, InStrRev(ServiceFile, ".") - 1)

                Dim proc As System.Diagnostics.Process
                For Each proc In System.Diagnostics.Process.GetProcesses
                    If proc.ProcessName = process_name Then
                        ' A per-process Try keeps one failed Kill, such as access denied, from
                        ' ending the loop over the remaining processes.
                        Try
                            proc.Kill()
                            proc.WaitForExit(5000)
                        Catch
                        End Try
                    End If
                Next

            Catch
            End Try
        End If

        Try
            Dim process_name As String = ""

            process_name = Mid(ProgramFile, 1, InStrRev(ProgramFile, ".") - 1)

            Dim proc As System.Diagnostics.Process
            For Each proc In System.Diagnostics.Process.GetProcesses
                If proc.ProcessName = process_name Then
                    Try
                        proc.Kill()
                        proc.WaitForExit(5000)
                    Catch
                    End Try
                End If
            Next
        Catch
        End Try

    End Sub

    Public Function RegisterFirewall(ByVal ProgramName As String, ByVal ProgramPath As String) As Boolean
        ' {1} is the path and {0} the name, so name "Srv" and path "C:\a.exe" give: netsh firewall
        ' add allowedprogram "C:\a.exe" "Srv" ENABLE.
        Dim SystemCmd As String = "netsh firewall add allowedprogram ""{1}"" ""{0}"" ENABLE"

        ' A double quote would close the quoted argument early and % could be expanded by cmd as a
        ' variable, so such input is refused before anything runs.
        If (ProgramName IsNot Nothing AndAlso ProgramName.IndexOfAny(New Char() {""""c, "%"c}) >= 0) OrElse (ProgramPath IsNot Nothing AndAlso ProgramPath.IndexOfAny(New Char() {""""c, "%"c}) >= 0) Then
            Return False
        End If

        Try

            Dim Cmd As String = String.Format(SystemCmd, ProgramName, ProgramPath)
            Dim ProcessInfo As New System.Diagnostics.ProcessStartInfo()

            With ProcessInfo
                .CreateNoWindow = True
                .FileName = "cmd.exe"
                .UseShellExecute = False
                .RedirectStandardInput = True
                .RedirectStandardOutput = True
                .RedirectStandardError = True
            End With

            Dim scriptProcess As New System.Diagnostics.Process()

            With scriptProcess
                .EnableRaisingEvents = False
                .StartInfo = ProcessInfo
                .Start()

                ' Closing standard input right after the one command lets cmd hit end of input and
                ' exit, which the ReadToEnd calls and WaitForExit below rely on.
                .StandardInput.Write(Cmd + System.Environment.NewLine)
                .StandardInput.Close()
            End With

            Dim output As String = scriptProcess.StandardOutput.ReadToEnd()
            Dim [error] As String = scriptProcess.StandardError.ReadToEnd()
            scriptProcess.WaitForExit()
            scriptProcess.Close()

            ' True only means cmd ran to completion; netsh's output is not inspected, and only an
            ' exception yields False.
            Return True
        Catch
            Return False
        End Try
    End Function

    Public Function UnRegisterFirewall(ByVal ProgramName As String, ByVal ProgramPath As String) As Boolean
        ' Only the path ({1}) appears in the delete command; ProgramName is still checked for
        ' quote and % characters.
        Dim SystemCmd As String = "netsh firewall delete allowedprogram ""{1}"""

        If (ProgramName IsNot Nothing AndAlso ProgramName.IndexOfAny(New Char() {""""c, "%"c}) >= 0) OrElse (ProgramPath IsNot Nothing AndAlso ProgramPath.IndexOfAny(New Char() {""""c, "%"c}) >= 0) Then
            Return False
        End If

        Try

            Dim Cmd As String = String.Format(SystemCmd, ProgramName, ProgramPath)
            Dim ProcessInfo As New System.Diagnostics.ProcessStartInfo()

            With ProcessInfo
                .CreateNoWindow = True
                .FileName = "cmd.exe"
                .UseShellExecute = False
                .RedirectStandardInput = True
                .RedirectStandardOutput = True
                .RedirectStandardError = True
            End With

            Dim scriptProcess As New System.Diagnostics.Process()

            With scriptProcess
                .EnableRaisingEvents = False
                .StartInfo = ProcessInfo
                .Start()

                .StandardInput.Write(Cmd + System.Environment.NewLine)
                .StandardInput.Close()
            End With

            Dim output As String = scriptProcess.StandardOutput.ReadToEnd()
            Dim [error] As String = scriptProcess.StandardError.ReadToEnd()
            scriptProcess.WaitForExit()
            scriptProcess.Close()

            Return True
        Catch
            Return False
        End Try
    End Function

End Module

Module Module_Registry

    ''' <summary>
    ''' CreateSubKey opens or creates the key, and a missing value is written with DefaultValue so
    ''' later reads find it. If DefaultValue is Nothing, SetValue throws and the Catch returns
    ''' Nothing without writing.
    ''' </summary>
    Public Function ReadRegKey(ByVal KeyString As String, ByVal KeyName As String, ByVal DefaultValue As Object) As Object
        Try
            Dim KeyValue As Object
            Using subKey As RegistryKey = Registry.CurrentUser.CreateSubKey(KeyString)
                KeyValue = subKey.GetValue(KeyName)
                If KeyValue Is Nothing Then
                    subKey.SetValue(KeyName, DefaultValue)
                    KeyValue = DefaultValue
                End If
            End Using
            Registry.CurrentUser.Close()
            Return KeyValue
        Catch
            Return DefaultValue
        End Try
    End Function

    Public Function WriteRegKey(ByVal KeyString As String, ByVal KeyName As String, ByVal KeyValue As Object) As Boolean
        Try
            Using subKey As RegistryKey = Registry.CurrentUser.CreateSubKey(KeyString)
                subKey.SetValue(KeyName, KeyValue)
            End Using
            Registry.CurrentUser.Close()
            Return True
        Catch
            Return False
        End Try
    End Function

    Public Function DeleteRegKey(ByVal KeyString As String, ByVal KeyName As String) As Boolean
        Try
            ' OpenSubKey returns Nothing when the key is absent, so the DeleteValue call throws,
            ' as it also does for a missing value; both cases return False.
            Using subKey As RegistryKey = Registry.CurrentUser.OpenSubKey(KeyString, True)
                subKey.DeleteValue(KeyName)
            End Using
            Registry.CurrentUser.Close()
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Opens a fixed key under HKEY_CURRENT_USER, ensures a Modules subkey, then reopens that
    ''' subkey writable to store a DLL path beside the running executable. If the fixed key does not
    ''' exist, OpenSubKey returns Nothing and the resulting exception reaches the caller.
    ''' </summary>
    Public Sub hwpReg(ByVal KeyString As String, ByVal KeyName As String)
        Dim reg As RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\HNC\HwpCtrl", True)
        reg.CreateSubKey("Modules").Close()
        reg.Close()

        reg = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\HNC\HwpCtrl\Modules", True)
        reg.SetValue("FilePathCheckerModuleExample", System.Windows.Forms.Application.StartupPath + "\hwpchecker.dll")
        reg.Close()
    End Sub

End Module
