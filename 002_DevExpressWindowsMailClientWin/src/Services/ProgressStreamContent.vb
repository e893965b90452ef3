' Uploads a stream as HTTP request content while reporting progress: SerializeToStreamAsync copies
' the wrapped stream into the request in chunks, and the callback fires only when the whole-number
' percentage changes. TryComputeLength reports the given total as the content length.
Namespace Services

''' <summary>
''' HTTP 上传的进度流包装器，将内部流复制到目标流时，
''' 每当百分比变化就通过 <see cref="_cb"/> 回调报告已发送字节数与总字节数。
''' </summary>
Friend Class ProgressStreamContent
    Inherits System.Net.Http.HttpContent
    Private ReadOnly _stream As System.IO.Stream
    Private ReadOnly _total As Long
    Private ReadOnly _cb As Action(Of Long, Long)

    Public Sub New(stream As System.IO.Stream, total As Long, cb As Action(Of Long, Long))
        _stream = stream
        _total = total
        _cb = cb
    End Sub

    Protected Overrides Async Function SerializeToStreamAsync(target As System.IO.Stream, context As System.Net.TransportContext) As Task
        ' Upper bound &H13FFF gives an 81,920-byte buffer; lastPercent starts at -1 so the first
        ' chunk always reports.
        Dim buffer(&H13FFF) As Byte, totalCopied As Long = 0, lastPercent As Integer = -1
        Try
            Do
                Dim bytesRead As Integer = Await _stream.ReadAsync(buffer, 0, buffer.Length)
                If bytesRead <= 0 Then Exit Do
                Await target.WriteAsync(buffer, 0, bytesRead)
                totalCopied += bytesRead
                ' Integer division: 81,920 of 200,000 bytes gives 40; with a zero total the
                ' percent stays 0, so only the first chunk reports.
                Dim percent As Integer = If(_total > 0, CInt(totalCopied * 100 \ _total), 0)
                If percent <> lastPercent Then
                    lastPercent = percent
                    ' Callback exceptions are swallowed so a failing handler cannot abort the
                    ' upload.
                    Try
                        _cb(totalCopied, _total)
                    Catch
                    End Try
                End If
            Loop
        Finally
            ' The wrapped stream is disposed whether the copy finishes or throws.
            _stream.Dispose()
        End Try
    End Function

    Protected Overrides Function TryComputeLength(ByRef length As Long) As Boolean
        length = _total
        Return True
    End Function
End Class

End Namespace
