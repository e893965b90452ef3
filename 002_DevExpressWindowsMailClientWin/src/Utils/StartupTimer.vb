' Appends timing lines per key to starttiming.log in the application folder. The first Log for a
' key starts a stopwatch and writes a header. Each later Log writes the total elapsed time and the
' time since the previous call. Reset drops the key, so the next Log starts a fresh measurement.
' One lock guards both dictionaries and the file append.
Namespace Utils
''' <summary>
''' 초기화 단계별 소요시간 측정 — 폼 생성(.Designer)부터 로드 끝까지 구간 계측
''' 출력: (exe 폴더)/starttiming.log  (콘솔 창 없이 파일 누적)
''' 사용: Utils.StartupTimer.Log("폼명", "단계설명")  /  Utils.StartupTimer.Reset("폼명")
''' </summary>
Public Module StartupTimer
    ''' <summary>
    ''' Holds one stopwatch per key, and _last holds its elapsed value at the previous Log; Log and
    ''' Reset always add or remove a key in both dictionaries together.
    ''' </summary>
    Private ReadOnly _sw As New Dictionary(Of String, Stopwatch)
    Private ReadOnly _last As New Dictionary(Of String, Long)
    Private ReadOnly _lock As New Object

    Public Sub Log(ByVal 폼 As String, ByVal 단계 As String)
        Try
            SyncLock _lock
                Dim sb As New System.Text.StringBuilder()
                If Not _sw.ContainsKey(폼) Then
                    _sw(폼) = Stopwatch.StartNew() : _last(폼) = 0
                    sb.AppendLine()  ' 새 측정 시작 구분(빈 줄)
                    Dim envMs As String = ""
                    Try : envMs = "  [프로세스 시작 후 " & CInt((Date.Now - Process.GetCurrentProcess().StartTime).TotalMilliseconds) & "ms]" : Catch : End Try
                    sb.AppendLine("=== " & 폼 & "  " & Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & envMs & " ===")
                End If
                Dim ms As Long = _sw(폼).ElapsedMilliseconds
                ' Example: calls at 120 ms and then 450 ms print +120 and +330.
                Dim delta As Long = ms - _last(폼) : _last(폼) = ms
                sb.AppendLine(String.Format("{0,6}ms (+{1,5}ms)  {2}", ms, delta, 단계))
                ' The file is opened and appended on every call, and any I/O error is swallowed.
                System.IO.File.AppendAllText(System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "starttiming.log"), sb.ToString(), System.Text.Encoding.UTF8)
            End SyncLock
        Catch : End Try
    End Sub

    Public Sub Reset(ByVal 폼 As String)
        Try
            SyncLock _lock
                _sw.Remove(폼) : _last.Remove(폼)
            End SyncLock
        Catch : End Try
    End Sub
End Module
End Namespace
