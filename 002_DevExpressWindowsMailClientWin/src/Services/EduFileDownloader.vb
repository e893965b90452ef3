Imports System.IO

Namespace Services
''' <summary>
''' EduFileUploader 로 올린 파일(공지 첨부·학습/업무자료)을 파일 서버에서 내려받는다.
''' 서버 위치는 올릴 때와 같은 "지역\학교\폴더\파일명". 목록·받기는 파일 서버(Connector3.File).
''' </summary>
Public Module EduFileDownloader
    ''' <summary>
    ''' The setting is read once, when the module first initializes. If DownloadHost is unset it
    ''' falls back to UploadHost, then to the default literal, and later setting changes are not
    ''' seen.
    ''' </summary>
    Private ReadOnly HOST As String = ServerSettings.Value("DownloadHost", ServerSettings.Value("UploadHost", "upload.example"))
    ''' <summary>
    ''' 8004 is the fallback handed to ServerSettings.Port when DownloadPort is not configured.
    ''' </summary>
    Private ReadOnly PORT As Integer = ServerSettings.Port("DownloadPort", 8004)

    ''' <summary>
    ''' 한 파일: root\group\subPath\name 을 destDir 에 받는다. 진행 콜백: (받은바이트, 전체바이트).
    ''' </summary>
    Public Function DownloadFile(root As String, group As String, subPath As String, name As String, destDir As String,
                                 Optional progress As Action(Of Long, Long) = Nothing,
                                 Optional cancelled As Func(Of Boolean) = Nothing) As Boolean
        ' Null or empty parts are dropped before joining. For example, root "A", group "" and
        ' subPath "B" give "A\B" with no doubled separator.
        Dim folder As String = String.Join("\", {root, group, subPath}.Where(Function(x) Not String.IsNullOrEmpty(x)))
        ' The folder is listed first so 받기 can compare the downloaded length with the listed size.
        Return 받기(New Connector3.File() With {.IP = HOST, .Port = PORT}, folder, name, destDir, 목록(folder), progress, cancelled)
    End Function

    ''' <summary>
    ''' 한 폴더: 시도\학교\폴더 의 파일을 모두 saveDir 에 받는다. total 에 파일 수, 받은 파일 수를 돌려준다.
    ''' 진행 콜백: (파일명, 몇번째, 전체개수, 받은바이트, 전체바이트).
    ''' </summary>
    Public Function DownloadFolder(시도 As String, 학교 As String, 폴더 As String, saveDir As String, ByRef total As Integer,
                                   Optional progress As Action(Of String, Integer, Integer, Long, Long) = Nothing,
                                   Optional cancelled As Func(Of Boolean) = Nothing) As Integer
        ' Unlike DownloadFile, empty parts are not filtered here, so an empty 학교 yields "시도\\폴더".
        Dim folder As String = 시도 & "\" & 학교 & "\" & 폴더
        Dim files = 목록(folder)
        ' total is set before any download starts. If listing fails, the list is empty, so both
        ' total and the return value are 0.
        total = files.Count
        ' One connector is reused for every file in the folder.
        Dim fc As New Connector3.File() With {.IP = HOST, .Port = PORT}
        Dim ok As Integer = 0, i As Integer = 0
        For Each kv In files
            i += 1
            ' Cancellation is checked before each file, and the count of files already received is
            ' still returned.
            If cancelled IsNot Nothing AndAlso cancelled() Then Exit For
            ' idx is declared inside the loop, so each progress lambda captures that iteration's
            ' number rather than the shared counter i.
            Dim idx As Integer = i
            ' The null-conditional call inside the lambda means a Nothing progress callback is
            ' harmless.
            If 받기(fc, folder, kv.Key, saveDir, files,
                    Sub(recv, len) progress?.Invoke(kv.Key, idx, files.Count, recv, len), cancelled) Then ok += 1
        Next
        ' Only successful files are counted. Compare the result with total to see how many failed
        ' or were skipped after cancellation.
        Return ok
    End Function

    ' 서버 폴더의 (파일명 → 크기). 목록은 ChrW(2) 로 나뉘고, 파일명 다음 칸이 숫자면 그 크기다.
    Private Function 목록(folder As String) As Dictionary(Of String, Long)
        ' Keys ignore case, so the lookup in 받기 still finds a name whose case differs from the
        ' listing.
        Dim d As New Dictionary(Of String, Long)(StringComparer.OrdinalIgnoreCase)
        Dim s As String = ""
        Try
            ' Any exception while listing returns an empty dictionary, and callers treat that as a
            ' folder with no files.
            s = New Connector3.File() With {.IP = HOST, .Port = PORT}.List(folder)
        Catch
            Return d
        End Try
        Dim parts = If(s, "").Split(ChrW(2))
        For i = 0 To parts.Length - 1
            Dim p = parts(i).Trim()
            Dim n As Long
            ' Fields that parse as a whole number are sizes belonging to the previous name, so
            ' they are never taken as names.
            If p = "" OrElse Long.TryParse(p, n) Then Continue For
            ' Only the text after the last backslash is kept: "a\b\x.txt" gives "x.txt". A name
            ' with no backslash gives LastIndexOf −1 + 1 = 0, which is the whole string.
            Dim fn = p.Substring(p.LastIndexOf("\"c) + 1)
            If fn = "" Then Continue For
            Dim size As Long = 0
            ' A size is taken only from the next field, and only if it parses. For example,
            ' "x.txt","1024","y.txt" maps x.txt to 1024 and y.txt to 0.
            If i + 1 < parts.Length Then Long.TryParse(parts(i + 1).Trim(), size)
            ' A repeated name keeps the size of its later occurrence.
            d(fn) = size
        Next
        Return d
    End Function

    Private Function 받기(fc As Connector3.File, folder As String, name As String, destDir As String,
                         files As Dictionary(Of String, Long), progress As Action(Of Long, Long),
                         cancelled As Func(Of Boolean)) As Boolean
        Try
            ' Cancellation is checked before anything is created on disk.
            If cancelled IsNot Nothing AndAlso cancelled() Then Return False
            Directory.CreateDirectory(destDir)
            ' Path.GetFileName strips any folders from name, so the file lands directly in
            ' destDir. The remote path still uses name as given.
            Dim local As String = Path.Combine(destDir, Path.GetFileName(name))
            Dim size As Long = 0
            ' A name missing from the listing leaves size at 0, which means the size is unknown.
            files.TryGetValue(Path.GetFileName(name), size)
            progress?.Invoke(0, size)
            If Not fc.Down(folder & "\" & name, local, 0) Then Return False
            Dim got As Long = New FileInfo(local).Length
            ' When the size is unknown, the received length is reported as the total so the
            ' progress shows complete.
            progress?.Invoke(got, If(size > 0, size, got))
            ' This pumps pending window messages on the calling thread after each file.
            System.Windows.Forms.Application.DoEvents()
            ' With an unknown size any length is accepted. Otherwise the length must match
            ' exactly: if 1024 is listed and 1000 bytes arrive, the result is False, and the
            ' partial file is left in place.
            Return size <= 0 OrElse got = size
        Catch
            ' Any exception, including one thrown by the progress or cancel callbacks, becomes
            ' False.
            Return False
        End Try
    End Function

End Module
End Namespace
