Imports System.Threading
Imports Microsoft.Win32

Public Module AdminGuard_A_Memory
    ''' <summary>
    ''' Twenty consecutive wrong inputs start a fifteen-minute lock, and every wrong input first
    ''' waits DelayMs, so reaching the lock takes at least 20 × 400 ms = 8 seconds.
    ''' </summary>
    Private Const MaxFails As Integer = 20
    Private Const LockMinutes As Integer = 15
    Private Const DelayMs As Integer = 400
    Private Const RegPath As String = "Software\LanleNix\Admin"

    Public Enum VerifyResult
        Success
        Invalid
        Locked
    End Enum

    ''' <summary>
    ''' These are in-memory copies of the persisted values; loaded makes LoadState read the registry
    ''' at most once per process, so later registry changes are not picked up.
    ''' </summary>
    Private failCount As Integer = 0
    Private lockedUntilUtc As DateTime = DateTime.MinValue
    Private loaded As Boolean = False

    ''' <summary>
    ''' A missing key leaves the defaults, and an unparsable fail value sets failCount to 0;
    ''' RoundtripKind keeps the UTC kind written by SaveState's "o" format, so comparing with
    ''' DateTime.UtcNow stays in UTC.
    ''' </summary>
    Private Sub LoadState()
        If loaded Then Return
        loaded = True
        Try
            Using k = Registry.CurrentUser.OpenSubKey(RegPath)
                If k IsNot Nothing Then
                    Int32.TryParse(CStr(If(k.GetValue("fail"), "0")), failCount)
                    Dim dt As DateTime
                    If DateTime.TryParse(CStr(If(k.GetValue("lockUntil"), "")), Nothing, Globalization.DateTimeStyles.RoundtripKind, dt) Then
                        lockedUntilUtc = dt
                    End If
                End If
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Registry errors are ignored, so the counters then last only in memory for this process.
    ''' </summary>
    Private Sub SaveState()
        Try
            Using k = Registry.CurrentUser.CreateSubKey(RegPath)
                k.SetValue("fail", failCount.ToString())
                k.SetValue("lockUntil", lockedUntilUtc.ToUniversalTime().ToString("o"))
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Checks format only: true when the trimmed input is exactly eight characters that
    ''' Char.IsDigit accepts; Nothing is treated as empty and fails.
    ''' </summary>
    Public Function 관리자후보(ByVal input As String) As Boolean
        Dim s As String = If(input, "").Trim()
        If s.Length <> 8 Then Return False
        For Each c In s
            If Not Char.IsDigit(c) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' An active lock returns Locked without testing the password. Example: with failCount at 19, a
    ''' wrong input sleeps 400 ms, reaches 20, resets the counter to 0, sets the lock to now plus
    ''' fifteen minutes and returns Locked rather than Invalid.
    ''' </summary>
    Public Function VerifyWithLock(ByVal input As String) As VerifyResult
        LoadState()

        If DateTime.UtcNow < lockedUntilUtc Then Return VerifyResult.Locked

        Dim ok As Boolean = VerifyAdminPassword(input)
        If ok Then
            failCount = 0
            lockedUntilUtc = DateTime.MinValue
            SaveState()
            Return VerifyResult.Success
        End If

        Thread.Sleep(DelayMs)

        failCount += 1
        If failCount >= MaxFails Then
            failCount = 0
            lockedUntilUtc = DateTime.UtcNow.AddMinutes(LockMinutes)
            SaveState()
            Return VerifyResult.Locked
        End If

        SaveState()
        Return VerifyResult.Invalid
    End Function

    ''' <summary>
    ''' A DateTime.MinValue or past lock time gives 0.
    ''' </summary>
    Public Function GetLockRemainingSeconds() As Integer
        Dim remain As Integer = CInt(Math.Max(0, (lockedUntilUtc - DateTime.UtcNow).TotalSeconds))
        If remain < 0 Then remain = 0
        Return remain
    End Function
End Module
