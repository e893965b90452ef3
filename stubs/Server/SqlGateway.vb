' Stand-in for the SQL-over-HTTP gateway (query.php, queryvb6.php, query_secure.php) that Class_Data and
' Class_Data_Safe post to, and queryvb.php that 002's Class_Data posts to: runs the posted SQL on MariaDB and answers
' in the form their Execute/Read/ReadNext split. type=1: "1" when the statement ran, else "0" and the error.
' type=2: each field followed by Chr(&H7F), each row followed by Chr(3) (queryvb.php: Chr(13)); no rows, or an
' error, gives an empty answer. The body is form-encoded (application/x-www-form-urlencoded) and decoded as such.
Module SqlGateway
    Public Sub Handle(ctx As HttpListenerContext)
        ' The clients post "type=N&query=<form-encoded SQL>"; the form is decoded as a form-reading server does.
        Dim form = System.Web.HttpUtility.ParseQueryString(Encoding.UTF8.GetString(ReadBody(ctx)))
        Dim type = form("type")
        Dim sql = form("query")
        If type Is Nothing OrElse sql Is Nothing Then
            Reply(ctx, 400, "type and query expected")
            Return
        End If
        Dim vb = ctx.Request.RawUrl.Split("?"c)(0).EndsWith("/queryvb.php")

        Using cn = OpenDb(), cmd As New MySqlCommand(sql, cn)
            If type = "1" Then
                Try
                    cmd.ExecuteNonQuery()
                    Reply(ctx, 200, "1")
                Catch ex As MySqlException
                    Reply(ctx, 200, "0" & ex.Message)
                End Try
                Return
            End If

            Dim sb As New StringBuilder()
            Try
                Using rd = cmd.ExecuteReader()
                    While rd.Read()
                        For f = 0 To rd.FieldCount - 1
                            sb.Append(FieldText(rd, f)).Append(ChrW(&H7F))
                        Next
                        sb.Append(If(vb, ChrW(13), ChrW(3)))
                    End While
                End Using
            Catch ex As MySqlException
                Console.Error.WriteLine("query: " & ex.Message)
                sb.Clear()
            End Try
            Reply(ctx, 200, sb.ToString())
        End Using
    End Sub
End Module
