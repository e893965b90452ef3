' Stand-in for the file side of the 002 servers, which can't be had here:
' - the study/work material lists (/api/file/*), rows of edu_doc kind "file:<table>" (F2..F15 as the lists read them);
' - presigned upload and download URLs (db/upload-url, weekly/upload-url, output/upload-url, db/info) that point at
'   /blob/<name> here: PUT keeps the body in FilesDir/blob, GET hands it back;
' - the file service Connector3.File talks to: GET /list?dir= (each file under the folder as "\path" ChrW(2) size
'   ChrW(2)) and GET /down?file=&offset=, over the folder FilesDir/fileserver;
' - the upload service EduFileUploader talks to by TCP (STUB_UPLOAD_PORT, 3800): "A<path>" 0x7F, one byte back, then
'   the file's bytes until the sender closes; the file lands in FilesDir/fileserver/<path>.
Imports System.Net.Sockets
Imports System.Security.Cryptography
Imports System.Text.Json.Nodes
Imports System.Text.RegularExpressions

Module EduApiFiles
    ' F-number of each material field, as the material forms read them (F14 = views)
    Private ReadOnly FileCols As String() = {"", "", "cat", "title", "folder", "fileCount", "fileNames", "size", "author", "sido", "school",
                                             "subject", "memo", "savedAt", "", "notice"}

    Private ReadOnly Property ServerRoot As String
        Get
            Return Path.Combine(FilesDir, "fileserver")
        End Get
    End Property

    Public Function Answer(cn As MySqlConnection, op As String, req As JsonObject, ctx As HttpListenerContext) As JsonNode
        Dim host = "http://" & If(ctx.Request.Headers("Host"), "127.0.0.1:" & Port)
        Dim kind = "file:" & S(req, "table")
        Select Case op
            Case "file/insert" : Return Ok("id", Insert(cn, kind, "", 0, req.DeepClone().AsObject()))
            Case "file/request" : Return Ok("id", Insert(cn, "filerequest:" & S(req, "table"), "", 0, req.DeepClone().AsObject()))
            Case "file/delete"
                Return New JsonObject From {{"ok", Rows(cn, kind, True, req, "author", id:=Num(req, "id")).
                    Sum(Function(r) Cmd(cn, "delete from edu_doc where id = @p0", r.Id).ExecuteNonQuery()) > 0}}
            Case "file/newfolder"
                Return New JsonObject From {{"folder", S(req, "stamp") & "-" & (Rows(cn, kind, True).Count + 1)}}
            Case "file/count" : Return New JsonObject From {{"count", Materials(cn, kind, req).Count}}
            Case "file/catcount", "file/catcount/work"
                Dim o As New JsonObject
                For Each g In Rows(cn, kind, True).GroupBy(Function(r) S(r.Data, "cat"))
                    o(g.Key) = g.Count()
                Next
                For Each c In {"우리", "요청"}
                    o(c) = Materials(cn, kind, New JsonObject From {{"cat", c}, {"sido", S(req, "sido")}, {"school", S(req, "school")}}).Count
                Next
                Return o
            Case "file/list"
                Dim arr As New JsonArray
                For Each r In Materials(cn, kind, req).Skip(CInt(Math.Max(0, Num(req, "page") - 1)) * 20).Take(20)
                    Dim o As New JsonObject From {{"ID", r.Id.ToString()}}
                    For i = 2 To 15
                        o("F" & i) = If(i = 14, r.Hits.ToString(), S(r.Data, FileCols(i)))
                    Next
                    arr.Add(o)
                Next
                Return arr

            Case "db/upload-url" : Return Ok("url", host & "/blob/" & BlobName("db", KeyOf(req, "sido,school,year,key")))
            Case "db/commit"
                Dim f = BlobFile(BlobName("db", KeyOf(req, "sido,school,year,key")))
                If Not File.Exists(f) OrElse New FileInfo(f).Length <> Num(req, "size") Then Return Fail("올린 파일이 없습니다")
                Put(cn, "db", KeyOf(req, "sido,school,year,key"), req.DeepClone().AsObject())
                Return Ok()
            Case "db/info"
                Dim r = Rows(cn, "db", True, k:=KeyOf(req, "sido,school,year,key")).LastOrDefault()
                If r Is Nothing Then Return New JsonObject From {{"exists", False}}
                Return New JsonObject From {{"exists", True}, {"time", r.Time}, {"size", Num(r.Data, "size")},
                    {"url", host & "/blob/" & BlobName("db", KeyOf(req, "sido,school,year,key"))}}
            Case "db/listslots"
                Dim items As New JsonArray
                For Each r In Rows(cn, "db", True, req, "sido,school,year").Where(Function(x) S(x.Data, "key").StartsWith(S(req, "key")))
                    items.Add(New JsonObject From {{"slot", S(r.Data, "key")}, {"size", Num(r.Data, "size")}, {"time", r.Time}})
                Next
                Return Ok("items", items)
            Case "weekly/upload-url", "output/upload-url"
                Dim url = host & "/blob/" & BlobName(op, KeyOf(req, "sido,school,year,doc0,hak,ban,week")) & ".html"
                Return Ok("puturl", url, "url", url)
            Case "dbinfo"
                Return New JsonObject From {{"main", cn.Database}, {"tuk", cn.Database}, {"file", cn.Database}}
        End Select
        Return Nothing
    End Function

    ''' <summary>The materials a list shows: of the category (all for "" or 전체; "우리" = the asking school's of every
    ''' category; "요청" = the requests, their count shown as 요청), with the keyword in title or memo;
    ''' notices first, then the newest.</summary>
    Private Function Materials(cn As MySqlConnection, kind As String, req As JsonObject) As List(Of EduApi.Row)
        Dim cat = S(req, "cat"), word = S(req, "keyword")
        Dim lst = Rows(cn, If(cat = "요청", kind.Replace("file:", "filerequest:"), kind), True)
        If cat = "요청" Then lst.ForEach(Sub(r) r.Data("fileCount") = "요청")
        Return lst.Where(Function(r) (cat = "" OrElse cat = "전체" OrElse cat = "요청" OrElse S(r.Data, "cat") = cat OrElse
                                      (cat = "우리" AndAlso Matches(r.Data, req, "sido,school"))) AndAlso
                                              (word = "" OrElse S(r.Data, "title").Contains(word) OrElse S(r.Data, "memo").Contains(word))).
            OrderByDescending(Function(r) S(r.Data, "notice") = "공지").ThenByDescending(Function(r) r.Id).ToList()
    End Function

    Private Function BlobName(what As String, key As String) As String
        Return Convert.ToHexString(SHA256.HashData(Encoding.UTF8.GetBytes(what & "|" & key))).ToLowerInvariant()
    End Function

    Private Function BlobFile(name As String) As String
        Return Path.Combine(FilesDir, "blob", name)
    End Function

    ''' <summary>/blob/&lt;name&gt;: PUT keeps the body, GET gives it back.</summary>
    Public Sub Blob(ctx As HttpListenerContext, name As String)
        If Not Regex.IsMatch(name, "^[0-9a-f]{64}(\.html)?$") Then
            Reply(ctx, 404, "not found")
            Return
        End If
        Dim f = BlobFile(name)
        If ctx.Request.HttpMethod = "PUT" Then
            Directory.CreateDirectory(Path.GetDirectoryName(f))
            Using fs = File.Create(f)
                ctx.Request.InputStream.CopyTo(fs)
            End Using
            Reply(ctx, 200, "")
        ElseIf File.Exists(f) Then
            Reply(ctx, 200, File.ReadAllBytes(f), If(name.EndsWith(".html"), "text/html; charset=utf-8", "application/octet-stream"))
        Else
            Reply(ctx, 404, "not found")
        End If
    End Sub

    ''' <summary>The file service: /list and /down.</summary>
    Public Sub FileService(ctx As HttpListenerContext, p As String)
        Dim q = ctx.Request.QueryString
        If p = "/list" Then
            Dim dir = Local(If(q("dir"), ""))
            Dim sb As New StringBuilder()
            If dir IsNot Nothing AndAlso Directory.Exists(dir) Then
                For Each f In Directory.GetFiles(dir, "*", SearchOption.AllDirectories).OrderBy(Function(x) x, StringComparer.Ordinal)
                    sb.Append("\" & Path.GetRelativePath(dir, f).Replace("/"c, "\"c)).Append(ChrW(2)).Append(New FileInfo(f).Length).Append(ChrW(2))
                Next
            End If
            Reply(ctx, 200, sb.ToString())
            Return
        End If
        Dim file = Local(If(q("file"), ""))
        If file Is Nothing OrElse Not IO.File.Exists(file) Then
            Reply(ctx, 404, "not found")
            Return
        End If
        Dim bytes = IO.File.ReadAllBytes(file)
        Dim offset = CInt(Math.Min(bytes.Length, Math.Max(0, Val(If(q("offset"), "0")))))
        Reply(ctx, 200, bytes.Skip(offset).ToArray(), "application/octet-stream")
    End Sub

    ''' <summary>A server path ("시도\학교\폴더\이름") as a local one under the file service's folder; Nothing outside it.</summary>
    Private Function Local(remote As String) As String
        Dim f = Path.GetFullPath(Path.Combine(ServerRoot, remote.Replace("\"c, "/"c).TrimStart("/"c)))
        Return If(f = ServerRoot OrElse f.StartsWith(ServerRoot & Path.DirectorySeparatorChar), f, Nothing)
    End Function

    ''' <summary>Starts the TCP upload service.</summary>
    Public Sub StartUpload(port As Integer)
        ListenTcp(port, AddressOf Receive)
    End Sub

    Private Sub Receive(c As TcpClient)
        Try
            Using s = c.GetStream()
                Dim head As New List(Of Byte)
                Do
                    Dim b = s.ReadByte()
                    If b < 0 Then Return
                    If b = &H7F Then Exit Do
                    head.Add(CByte(b))
                Loop
                Dim name = Encoding.UTF8.GetString(head.ToArray())
                Dim f = If(name.StartsWith("A"), Local(name.Substring(1)), Nothing)
                If f Is Nothing OrElse f = ServerRoot Then Return
                Directory.CreateDirectory(Path.GetDirectoryName(f))
                s.WriteByte(1)
                Using fs = File.Create(f)
                    s.CopyTo(fs)
                End Using
            End Using
        Catch ex As Exception
            Console.Error.WriteLine("upload: " & ex.Message)
        Finally
            c.Close()
        End Try
    End Sub
End Module
