' Stand-in for the web API that Class_YeApi calls (/api/ye/query, /insert, /delete, /deleteid; header X-Edu-Key):
' keeps the sentences in table tb_ye and answers {"ok":true, "rows":[[...]]} / {"ok":true, "count":n} /
' {"ok":false, "msg":"..."}. A row is id, fsun, fyoung, fdan, fye, fye2, fsido, fschool, fhak, lastdate
' (+ the group's count(*) when grouped by fye), the columns of every tb_ye select in 001_My.
Imports System.Text.Json

Module YeApi
    ' API field -> condition on tb_ye
    Private ReadOnly Conditions As New Dictionary(Of String, String) From {
        {"mail", "fmail = @mail"}, {"year", "fyear = @year"}, {"haki", "fhaki = @haki"}, {"sub", "fsub = @sub"},
        {"sub2", "fsub2 = @sub2"}, {"hak", "fhak = @hak"}, {"hak2", "fhak2 = @hak2"}, {"hak2ne", "fhak2 <> @hak2ne"},
        {"share", "fshare = @share"}, {"sido", "fsido = @sido"}, {"school", "fschool = @school"}, {"fye", "fye = @fye"},
        {"id", "id = @id"}, {"keyword", "(fye like concat('%', @keyword, '%') or fye2 like concat('%', @keyword, '%'))"}}

    Private Const Columns As String = "id, fsun, fyoung, fdan, fye, fye2, fsido, fschool, fhak, lastdate"

    Public Sub Handle(ctx As HttpListenerContext, op As String)
        If ctx.Request.Headers("X-Edu-Key") <> Setting("STUB_YE_API_KEY", "YOUR_API_KEY") Then
            Answer(ctx, 401, New Dictionary(Of String, Object) From {{"ok", False}, {"msg", "invalid key"}})
            Return
        End If
        Dim body = JsonDocument.Parse(ReadBody(ctx)).RootElement
        Dim res As New Dictionary(Of String, Object) From {{"ok", True}}
        Using cn = OpenDb()
            Select Case op
                Case "query"
                    Dim cmd As New MySqlCommand("", cn)
                    Dim where = Filter(body, cmd, Conditions.Keys)
                    Dim grouped = body.TryGetProperty("groupYe", Nothing) AndAlso body.GetProperty("groupYe").GetBoolean()
                    Dim group = If(grouped, " group by fye", "")
                    If Text(body, "op") = "count" Then
                        cmd.CommandText = "select count(*) from (select fye from tb_ye" & where & group & ") t"
                        res("count") = CInt(cmd.ExecuteScalar())
                    Else
                        Dim order = If(Text(body, "order") = "lastdate", " order by lastdate desc", " order by fsun")
                        Dim limit = If(body.TryGetProperty("limit", Nothing), body.GetProperty("limit").GetInt32(), 5000)
                        cmd.CommandText = "select " & Columns & If(grouped, ", count(*)", "") & " from tb_ye" & where & group & order & " limit " & limit
                        Dim rows As New List(Of Object())
                        Using rd = cmd.ExecuteReader()
                            While rd.Read()
                                Dim r(rd.FieldCount - 1) As Object
                                For f = 0 To rd.FieldCount - 1
                                    r(f) = If(rd.IsDBNull(f), Nothing, rd.GetValue(f))
                                Next
                                rows.Add(r)
                            End While
                        End Using
                        res("rows") = rows
                    End If
                Case "insert"
                    Dim n = 0
                    For Each row In body.GetProperty("rows").EnumerateArray()
                        Dim cmd As New MySqlCommand("insert into tb_ye set fmail = @mail, fyear = @year, fsido = @sido, fschool = @school, fhaki = @haki", cn)
                        For Each k In {"mail", "year", "sido", "school", "haki"}
                            cmd.Parameters.AddWithValue("@" & k, Text(body, k))
                        Next
                        ' row field -> column; a field the row leaves out keeps the column's default
                        For Each k In {"hak", "hak2", "sun", "sub", "sub2", "sub3", "young", "dan", "ye", "ye2", "share", "lastdate"}
                            If Not row.TryGetProperty(k, Nothing) Then Continue For
                            Dim col = If(k = "lastdate", k, "f" & k)
                            cmd.CommandText &= ", " & col & " = @" & k
                            cmd.Parameters.AddWithValue("@" & k, If(k = "sun", CObj(row.GetProperty(k).GetInt32()), Text(row, k)))
                        Next
                        n += cmd.ExecuteNonQuery()
                    Next
                    res("count") = n
                Case "delete", "deleteid"
                    ' deleteid removes the row by its id (and fye, if given) whoever owns it, as its SQL does.
                    Dim cmd As New MySqlCommand("", cn)
                    Dim keys = If(op = "deleteid", {"id", "fye"}, {"mail", "year", "haki", "sub", "sub2", "hak2", "hak2ne"})
                    Dim where = Filter(body, cmd, keys)
                    If where = "" Then
                        Answer(ctx, 400, New Dictionary(Of String, Object) From {{"ok", False}, {"msg", "no condition"}})
                        Return
                    End If
                    cmd.CommandText = "delete from tb_ye" & where
                    res("count") = cmd.ExecuteNonQuery()
                Case Else
                    Answer(ctx, 404, New Dictionary(Of String, Object) From {{"ok", False}, {"msg", "unknown api " & op}})
                    Return
            End Select
        End Using
        Answer(ctx, 200, res)
    End Sub

    ''' <summary>" where ..." from the body's fields among keys, their values added to cmd; "" when none.</summary>
    Private Function Filter(body As JsonElement, cmd As MySqlCommand, keys As IEnumerable(Of String)) As String
        Dim parts As New List(Of String)
        For Each k In keys
            If Not body.TryGetProperty(k, Nothing) Then Continue For
            parts.Add(Conditions(k))
            cmd.Parameters.AddWithValue("@" & k, Text(body, k))
        Next
        Return If(parts.Count = 0, "", " where " & String.Join(" and ", parts))
    End Function

    Private Function Text(e As JsonElement, name As String) As String
        Dim v As JsonElement
        If Not e.TryGetProperty(name, v) Then Return ""
        Return If(v.ValueKind = JsonValueKind.String, v.GetString(), v.GetRawText())
    End Function

    Private Sub Answer(ctx As HttpListenerContext, status As Integer, res As Dictionary(Of String, Object))
        Reply(ctx, status, JsonSerializer.Serialize(res), "application/json; charset=utf-8")
    End Sub
End Module
