Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Namespace Services
Public Module EduFileUploader
    Private ReadOnly HOST As String = ServerSettings.Value("UploadHost", "upload.example")
    Private ReadOnly PORT As Integer = ServerSettings.Port("UploadPort", 3800)

    ''' <summary>
    ''' 파일 업로드 성공 시 True, 진행 콜백: (전송바이트, 전체바이트)
    ''' </summary>
    Public Function UploadFile(localPath As String,
                              destRel As String,
                              Optional progress As Action(Of Long, Long) = Nothing,
                              Optional cancelled As Func(Of Boolean) = Nothing) As Boolean
        Dim s As Socket = Nothing
        Try
            Using fs = New FileStream(localPath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 8192)
                Dim total As Long = fs.Length

                ' 1) 연결(블로킹)
                s = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
                ' The 3 s limit covers only the one-byte reply. A timeout throws and the upload
                ' returns False. It is reset to 0 (no limit) before the data loop.
                s.ReceiveTimeout = 3000
                s.Connect(HOST, PORT)

                ' 2) "A<destRel>\u007F" 전송
                Dim hdr As Byte() = Encoding.UTF8.GetBytes("A" & destRel & ChrW(&H7F))
                s.Send(hdr)

                ' 3) 응답 1바이트 수신
                Dim ack(0) As Byte
                s.Receive(ack)

                ' 4) 파일 전송 루프
                s.ReceiveTimeout = 0
                Dim offset As Long = 0
                Dim buf(8191) As Byte
                While True
                    Dim r = fs.Read(buf, 0, buf.Length)
                    If r > 0 Then
                        Dim w = s.Send(buf, 0, r, SocketFlags.None)
                        offset += w
                        progress?.Invoke(offset, total)
                    Else
                        Exit While
                    End If

                    ' Pumps UI messages so cancellation can be requested, and is checked after
                    ' every chunk of up to 8192 bytes.
                    System.Windows.Forms.Application.DoEvents()
                    If cancelled IsNot Nothing AndAlso cancelled() Then
                        Try
                            s.Close()
                        Catch
                        End Try
                        Return False
                    End If
                End While
                ' Success means the bytes the socket accepted equal the length read at open. The
                ' file is shared for writing, so if it changes size mid-upload this returns False.
                Return (offset = total)
            End Using
        Catch
            Return False
        Finally
            Try
                ' s is Nothing if opening the file failed.
                s?.Close()
            Catch
            End Try
        End Try
    End Function

    Public Function UploadFileWithRetry(localPath As String,
                                    destRel As String,
                                    Optional tries As Integer = 3,
                                    Optional delayMs As Integer = 700,
                                    Optional progress As Action(Of Long, Long) = Nothing,
                                    Optional cancelled As Func(Of Boolean) = Nothing) As Boolean
        ' With tries of 0 or less, nothing is sent and the result is False.
        For i = 1 To tries
            ' Each attempt reopens the file and reports progress from zero again.
            If UploadFile(localPath, destRel, progress, cancelled) Then Return True
            ' On cancel, the remaining attempts and the delay are skipped.
            If cancelled IsNot Nothing AndAlso cancelled() Then Return False ' 취소 즉시 중단
            Try
                Thread.Sleep(delayMs)
            Catch
            End Try
        Next
        Return False
    End Function

End Module
End Namespace
