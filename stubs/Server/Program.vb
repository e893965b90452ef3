' Stand-in for the outside servers 001_My and 002 reach (SQL gateway, mail, web APIs, update files, SMS, file
' service), which can't be had here: the router. Listens on 127.0.0.1 only, keeps its data in MariaDB, and hands
' each request to the file of its service.
' Settings: first argument or STUB_SERVER_PORT (8099), STUB_SMS_PORT (9201), STUB_SERVER_DB (connection string),
' STUB_OUTBOX (./outbox), STUB_FILES (./files), STUB_YE_API_KEY (YOUR_API_KEY), STUB_SMS_TOKEN (YOUR_SMS_TOKEN),
' STUB_UPLOAD_PORT (3800); the 002 API's in EduApi*.vb.
Imports System.Globalization
Imports System.Net.Sockets
Imports System.Threading

Module Program
    Public Port As Integer
    Public ConnectionString As String
    Public OutboxDir As String
    Public FilesDir As String

    Sub Main(args As String())
        Port = CInt(If(args.Length > 0, args(0), Setting("STUB_SERVER_PORT", "8099")))
        ConnectionString = Setting("STUB_SERVER_DB", "Server=127.0.0.1;Port=3306;User ID=lanlenix;Password=lanlenix;Database=lanlenix") &
            ";Character Set=utf8mb4;Allow Zero DateTime=true;Treat Tiny As Boolean=false"
        OutboxDir = Path.GetFullPath(Setting("STUB_OUTBOX", "outbox"))
        FilesDir = Path.GetFullPath(Setting("STUB_FILES", "files"))
        Directory.CreateDirectory(OutboxDir)

        Using cn = OpenDb(), cmd As New MySqlCommand(File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "schema.sql")), cn)
            cmd.ExecuteNonQuery()
        End Using

        SmsService.Start(CInt(Setting("STUB_SMS_PORT", "9201")))
        EduApiFiles.StartUpload(CInt(Setting("STUB_UPLOAD_PORT", "3800")))
        ChatHub.Start(CInt(Setting("STUB_HUB_PORT", "8098")))
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & Port & "/")
        listener.Start()
        Console.WriteLine("stand-in server on http://127.0.0.1:" & Port & "/")
        Do
            Dim ctx = listener.GetContext()
            ThreadPool.QueueUserWorkItem(Sub() Route(ctx))
        Loop
    End Sub

    Private Sub Route(ctx As HttpListenerContext)
        ' RawUrl keeps a doubled slash ("//common.php") as the client sent it; only the end of the path counts.
        Dim p As String = ctx.Request.RawUrl.Split("?"c)(0)
        Try
            If p.EndsWith("/query.php") OrElse p.EndsWith("/queryvb6.php") OrElse p.EndsWith("/query_secure.php") OrElse p.EndsWith("/queryvb.php") Then
                SqlGateway.Handle(ctx)
            ElseIf p.EndsWith("/common.php") Then
                MailService.Handle(ctx)
            ElseIf p.EndsWith("/haksa_draft.php") Then
                HaksaDraft.Handle(ctx)
            ElseIf p.StartsWith("/api/chat/") Then
                ChatApi.Handle(ctx, p.Substring(10))
            ElseIf p.StartsWith("/api/ye/") Then
                YeApi.Handle(ctx, p.Substring(8))
            ElseIf EduApi.Serves(p) Then
                EduApi.Handle(ctx, p)
            ElseIf ctx.Request.HttpMethod = "GET" Then
                UpdateFiles.Handle(ctx, p)
            Else
                Reply(ctx, 404, "not found")
            End If
        Catch ex As Exception
            Console.Error.WriteLine(p & ": " & ex.Message)
            Try
                Reply(ctx, 500, ex.Message)
            Catch
            End Try
        End Try
    End Sub

    Public Function Setting(name As String, def As String) As String
        Dim v = Environment.GetEnvironmentVariable(name)
        Return If(String.IsNullOrEmpty(v), def, v)
    End Function

    Public Function OpenDb() As MySqlConnection
        Dim cn As New MySqlConnection(ConnectionString)
        cn.Open()
        Return cn
    End Function

    ''' <summary>A command whose values go in as @p0, @p1, ...</summary>
    Public Function Cmd(cn As MySqlConnection, sql As String, ParamArray values() As Object) As MySqlCommand
        Dim c As New MySqlCommand(sql, cn)
        For i = 0 To values.Length - 1
            c.Parameters.AddWithValue("@p" & i, values(i))
        Next
        Return c
    End Function

    Public Function ReadBody(ctx As HttpListenerContext) As Byte()
        Using ms As New MemoryStream()
            ctx.Request.InputStream.CopyTo(ms)
            Return ms.ToArray()
        End Using
    End Function

    Public Sub Reply(ctx As HttpListenerContext, status As Integer, text As String, Optional contentType As String = "text/plain; charset=utf-8")
        Reply(ctx, status, Encoding.UTF8.GetBytes(text), contentType)
    End Sub

    Public Sub Reply(ctx As HttpListenerContext, status As Integer, b As Byte(), contentType As String)
        ctx.Response.StatusCode = status
        ctx.Response.ContentType = contentType
        ctx.Response.ContentLength64 = b.Length
        ctx.Response.OutputStream.Write(b, 0, b.Length)
        ctx.Response.Close()
    End Sub

    ''' <summary>Accepts TCP connections on 127.0.0.1:port in the background, each served on the thread pool.</summary>
    Public Sub ListenTcp(port As Integer, serve As Action(Of TcpClient))
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Dim t As New Thread(Sub()
                                Do
                                    Dim c = listener.AcceptTcpClient()
                                    ThreadPool.QueueUserWorkItem(Sub() serve(c))
                                Loop
                            End Sub) With {.IsBackground = True}
        t.Start()
    End Sub

    ''' <summary>A field as text, the way a PHP page prints it: NULL as "", dates as yyyy-MM-dd HH:mm:ss.</summary>
    Public Function FieldText(rd As MySqlDataReader, f As Integer) As String
        If rd.IsDBNull(f) Then Return ""
        Dim v = rd.GetValue(f)
        Dim isDate = rd.GetDataTypeName(f).ToUpperInvariant() = "DATE"
        If TypeOf v Is MySqlDateTime Then
            Dim d As MySqlDateTime = v
            If Not d.IsValidDateTime Then Return If(isDate, "0000-00-00", "0000-00-00 00:00:00")
            v = d.GetDateTime()
        End If
        If TypeOf v Is DateTime Then Return CDate(v).ToString(If(isDate, "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss"), CultureInfo.InvariantCulture)
        If TypeOf v Is Byte() Then Return Encoding.UTF8.GetString(DirectCast(v, Byte()))
        Return Convert.ToString(v, CultureInfo.InvariantCulture)
    End Function
End Module
