' Stand-in for the SMS service Class_Sms reaches over TCP: takes "06" + 4-digit byte count + JSON {key, tel, cb,
' msg, title, date, charset}, records it in table sms_log, and answers 31 bytes: "06" + "0025" + the 2-digit result
' code Class_Sms maps (00 sent, 23 bad data, 96 token not usable) + yyyyMMddHHmmss + the 9-digit record number.
Imports System.Net.Sockets
Imports System.Text.Json

Module SmsService
    Public Sub Start(smsPort As Integer)
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance)
        ListenTcp(smsPort, AddressOf Serve)
    End Sub

    Private Sub Serve(client As TcpClient)
        Try
            Using client
                client.ReceiveTimeout = 10000
                Dim s = client.GetStream()
                Dim head = Encoding.ASCII.GetString(ReadBytes(s, 6))
                Dim size As Integer
                Dim raw = ""
                Dim code = "23"
                Dim tel = "", cb = "", title = "", msg = "", rdate = ""
                If head.StartsWith("06") AndAlso Integer.TryParse(head.Substring(2), size) Then
                    Dim data = ReadBytes(s, size)
                    ' Class_Sms writes in the system's default encoding: UTF-8 here, code page 949 on Korean Windows.
                    Try
                        raw = New UTF8Encoding(False, True).GetString(data)
                    Catch ex As DecoderFallbackException
                        raw = Encoding.GetEncoding(949).GetString(data)
                    End Try
                    Try
                        Dim j = JsonDocument.Parse(raw).RootElement
                        tel = j.GetProperty("tel").GetString()
                        cb = j.GetProperty("cb").GetString()
                        title = j.GetProperty("title").GetString()
                        msg = j.GetProperty("msg").GetString()
                        rdate = j.GetProperty("date").GetString()
                        If tel = "" OrElse msg = "" Then
                            code = "23"
                        ElseIf j.GetProperty("key").GetString() <> Setting("STUB_SMS_TOKEN", "YOUR_SMS_TOKEN") Then
                            code = "96"
                        Else
                            code = "00"
                        End If
                    Catch ex As Exception When TypeOf ex Is JsonException OrElse TypeOf ex Is KeyNotFoundException OrElse TypeOf ex Is InvalidOperationException
                        code = "23"
                    End Try
                End If
                Dim id As Long
                Using cn = OpenDb()
                    Cmd(cn, "insert into sms_log (tel, cb, title, msg, rdate, result, raw) values (@p0, @p1, @p2, @p3, @p4, @p5, @p6)",
                        tel, cb, title, msg, rdate, code, raw).ExecuteNonQuery()
                    id = CLng(Cmd(cn, "select last_insert_id()").ExecuteScalar())
                End Using
                Dim answer = Encoding.ASCII.GetBytes("060025" & code & Now.ToString("yyyyMMddHHmmss") & (id Mod 1000000000).ToString("D9"))
                s.Write(answer, 0, answer.Length)
            End Using
        Catch ex As Exception
            Console.Error.WriteLine("sms: " & ex.Message)
        End Try
    End Sub

    Private Function ReadBytes(s As NetworkStream, n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Dim got = 0
        While got < n
            Dim r = s.Read(b, got, n - got)
            If r = 0 Then Exit While
            got += r
        End While
        Return If(got = n, b, b.Take(got).ToArray())
    End Function
End Module
