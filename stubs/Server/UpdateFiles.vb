' Stand-in for the download host of the update text files (ver_al.txt, inform_al.txt, informdn_al.txt,
' imsi_server.txt under /together/) that Form_Login and Form_0Start read: serves the files of the folder
' FilesDir (STUB_FILES, ./files) by their path.
Module UpdateFiles
    Public Sub Handle(ctx As HttpListenerContext, urlPath As String)
        Dim file = Path.GetFullPath(Path.Combine(FilesDir, Uri.UnescapeDataString(urlPath).TrimStart("/"c)))
        If Not file.StartsWith(FilesDir & Path.DirectorySeparatorChar) OrElse Not IO.File.Exists(file) Then
            Reply(ctx, 404, "not found")
            Return
        End If
        Reply(ctx, 200, IO.File.ReadAllText(file))
    End Sub
End Module
