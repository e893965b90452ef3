' Emulates a small database reader by turning SQL text aimed at tb_ye, gum and yemun into JSON
' POST calls on an HTTP API. Execute sends INSERT and DELETE strings to ExecInsert and ExecDelete.
' ExecuteRead and ExecuteCount pass SELECT strings to SelectToApi, which uses ParseWhere to map
' WHERE conditions onto API fields. Every request goes through Post, which returns the parsed
' reply dictionary or Nothing. Rows from ExecuteRead are buffered and walked with ReadNext, then
' Read or FieldCount, because the cursor starts before the first row; failures are reported
' through the shared LastError instead of exceptions.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Web.Script.Serialization

''' <summary>
''' /api/ye/* 호출 브리지
''' </summary>
Public Class Class_YeApi
    ''' <summary>
    ''' Post joins this directly with a path that begins with a slash, e.g. BaseUrl &amp;
    ''' "/api/ye/query".
    ''' </summary>
    Public Shared BaseUrl As String = 서버("https://api.service.example")
    Public Shared ApiKey As String = "YOUR_API_KEY"
    ''' <summary>
    ''' Shared by every instance, so the most recent failure on any instance overwrites it.
    ''' </summary>
    Public Shared LastError As String = ""
    ''' <summary>
    ''' Holds the last mail value seen in a SELECT's WHERE; MailFallback prefers it when an insert
    ''' or delete carries no fmail.
    ''' </summary>
    Private Shared 내메일추적 As String = ""

    ''' <summary>
    ''' Each entry is one reply row as an object array; pos -1 means no current row until ReadNext
    ''' is called.
    ''' </summary>
    Private rows As New List(Of Object())()
    Private pos As Integer = -1
    ''' <summary>
    ''' Raising MaxJsonLength lets large replies (up to the 5000-row limit sent by SelectToApi)
    ''' deserialize without the serializer's length error.
    ''' </summary>
    Private ReadOnly js As New JavaScriptSerializer() With {.MaxJsonLength = Integer.MaxValue}

    ''' <summary>
    ''' No connection is opened here; it only forces TLS 1.2 for later requests and returns True
    ''' even if setting that fails.
    ''' </summary>
    Public Function Connect() As Boolean
        Try
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        Catch
        End Try
        Return True
    End Function

    Public Function [Exit]() As Boolean
        rows.Clear() : pos = -1 : Return True
    End Function

    Public Function Close() As Boolean
        rows.Clear() : pos = -1 : Return True
    End Function

    Public Function FieldCount() As Integer
        ' Before the first ReadNext or after the last row there is no current row, so the count is
        ' 0.
        If pos < 0 OrElse pos >= rows.Count Then Return 0
        Return rows(pos).Length
    End Function

    Public Function Read(ByVal Field As Integer) As String
        Try
            If pos < 0 OrElse pos >= rows.Count Then Return String.Empty
            Dim r As Object() = rows(pos)
            ' An out-of-range index and a null cell both give an empty string, the same as a real
            ' empty value.
            If Field >= 0 AndAlso Field < r.Length AndAlso r(Field) IsNot Nothing Then Return r(Field).ToString()
            Return String.Empty
        Catch
            Return String.Empty
        End Try
    End Function

    Public Function ReadNext() As Boolean
        ' The cursor moves before the check, so the first call goes from -1 to 0; with 3 rows the
        ' fourth call sets pos to 3 and returns False.
        pos += 1
        Return pos < rows.Count
    End Function

    ' ===== 실행 =====
    Public Function Execute(ByVal Sql As String) As Boolean
        Try
            LastError = ""
            ' Whitespace is collapsed only for the prefix test; the raw Sql goes to the handlers
            ' so spaces inside quoted values survive.
            Dim s As String = Norm(Sql)
            If s.StartsWith("insert into tb_ye", StringComparison.OrdinalIgnoreCase) Then Return ExecInsert(Sql)
            If s.StartsWith("delete from tb_ye", StringComparison.OrdinalIgnoreCase) Then Return ExecDelete(Sql)
            LastError = "지원하지 않는 문장: " & Left(Sql, 60)
            Return False
        Catch ex As Exception
            LastError = ex.Message
            Return False
        End Try
    End Function

    Public Function ExecuteRead(ByVal Sql As String) As Boolean
        ' Clearing first means a failed query leaves an empty result, not the previous one.
        rows.Clear() : pos = -1 : LastError = ""
        Try
            Dim d = SelectToApi(Sql)
            If d Is Nothing OrElse Not Ok(d) Then Return False
            ' A successful reply with no "rows" key still returns True with zero rows.
            If d.ContainsKey("rows") Then rows = ToRows(d("rows"))
            Return True
        Catch ex As Exception
            LastError = ex.Message
            Return False
        End Try
    End Function

    Public Function ExecuteCount(ByVal Sql As String) As Integer
        Try
            LastError = ""
            ' forceCount makes SelectToApi send op "count" even when the SQL is a plain row
            ' select.
            Dim d = SelectToApi(Sql, True)
            If d Is Nothing OrElse Not Ok(d) Then Return 0
            ' The server's count is preferred; otherwise rows are counted. Every failure,
            ' exceptions included, returns 0, the same as an empty match.
            If d.ContainsKey("count") Then Return CInt(d("count"))
            If d.ContainsKey("rows") Then Return ToRows(d("rows")).Count
            Return 0
        Catch
            Return 0
        End Try
    End Function

    ' ===== SQL → API 변환 =====
    Private Shared Function Norm(ByVal s As String) As String
        Return System.Text.RegularExpressions.Regex.Replace(If(s, ""), "\s+", " ").Trim()
    End Function

    Private Shared Function Ok(ByVal d As Dictionary(Of String, Object)) As Boolean
        ' A reply with no "ok" key counts as a failure.
        Return d.ContainsKey("ok") AndAlso Convert.ToBoolean(d("ok"))
    End Function

    Private Shared Function Unq(ByVal v As String) As String
        ' Undoes both SQL doubled quotes and backslash escapes, so O''Neil and O\'Neil both become
        ' O'Neil.
        Return If(v, "").Replace("''", "'").Replace("\'", "'")
    End Function

    ''' <summary>SQL의 WHERE 절을 파싱 → API 필드 딕셔너리</summary>
    Private Shared Function ParseWhere(ByVal sql As String, ByRef groupYe As Boolean, _
                                       ByRef orderLast As Boolean) As Dictionary(Of String, String)
        Dim w As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim s As String = Norm(sql)
        ' Everything after the first "where", including any group by or order by text, becomes the
        ' body scanned below.
        Dim m = System.Text.RegularExpressions.Regex.Match(s, "\bwhere\b(.*)$", _
                System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        If Not m.Success Then Return w
        Dim body As String = m.Groups(1).Value
        groupYe = System.Text.RegularExpressions.Regex.IsMatch(body, "group by fye", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        orderLast = System.Text.RegularExpressions.Regex.IsMatch(body, "order by lastdate", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' Only the first fye like '%...%' pattern is taken as the keyword; an empty pattern adds
        ' nothing.
        Dim kw = System.Text.RegularExpressions.Regex.Match(body, "fye like '%(.*?)%'", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        If kw.Success AndAlso kw.Groups(1).Value <> "" Then w("keyword") = Unq(kw.Groups(1).Value)
        ' Dropping the combined fye/fye2 keyword group keeps quoted text inside it from being
        ' picked up by the equality scan.
        body = System.Text.RegularExpressions.Regex.Replace(body, _
            "\(\s*fye like '%.*?%' or fye2 like '%.*?%'\s*\)", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        For Each cm As System.Text.RegularExpressions.Match In _
                System.Text.RegularExpressions.Regex.Matches(body, "(\w+)\s*(<>|=)\s*'((?:[^']|'')*)'")
            Dim c As String = cm.Groups(1).Value.ToLower()
            Dim op As String = cm.Groups(2).Value
            Dim v As String = Unq(cm.Groups(3).Value)
            Select Case c
                Case "fmail" : w("mail") = v
                Case "fyear" : w("year") = v
                Case "fhaki" : w("haki") = v
                Case "fsub" : w("sub") = v
                Case "fsub2" : w("sub2") = v
                Case "fhak" : w("hak") = v
                ' Only fhak2 uses the operator: fhak2 <> '3' becomes hak2ne = 3, while fhak2 = '3'
                ' becomes hak2 = 3.
                Case "fhak2" : If op = "=" Then w("hak2") = v Else w("hak2ne") = v
                Case "fshare" : w("share") = v
                Case "fsido" : w("sido") = v
                Case "fschool" : w("school") = v
                Case "fye" : w("fye") = v
            End Select
        Next
        ' The word boundary keeps this from matching inside names such as myid; the id must be an
        ' unquoted integer.
        Dim km = System.Text.RegularExpressions.Regex.Match(body, "\bid\s*=\s*(\d+)", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        If km.Success Then w("id") = km.Groups(1).Value
        Return w
    End Function

    Private Function SelectToApi(ByVal Sql As String, _
                                 Optional ByVal forceCount As Boolean = False) As Dictionary(Of String, Object)
        Dim s As String = Norm(Sql)
        ' gum and yemun selects skip WHERE parsing entirely, and only myid is sent, as an empty
        ' string if absent.
        If System.Text.RegularExpressions.Regex.IsMatch(s, "\bfrom gum\b", System.Text.RegularExpressions.RegexOptions.IgnoreCase) OrElse _
           System.Text.RegularExpressions.Regex.IsMatch(s, "\bfrom yemun\b", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
            Dim mm = System.Text.RegularExpressions.Regex.Match(s, "myid\s*=\s*'((?:[^']|'')*)'", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            Return Post(If(System.Text.RegularExpressions.Regex.IsMatch(s, "\bfrom gum\b", System.Text.RegularExpressions.RegexOptions.IgnoreCase), _
                           "/api/ye/gum", "/api/ye/pool"), _
                        New Dictionary(Of String, Object) From {{"myid", If(mm.Success, Unq(mm.Groups(1).Value), "")}})
        End If
        Dim groupYe As Boolean = False, orderLast As Boolean = False
        Dim w = ParseWhere(Sql, groupYe, orderLast)
        ' Count mode comes from the caller's flag or a select count( prefix in the SQL.
        Dim isCount As Boolean = forceCount OrElse _
            System.Text.RegularExpressions.Regex.IsMatch(s, "select\s+count\(", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim body As New Dictionary(Of String, Object)()
        body("op") = If(isCount, "count", "list")
        ' Only these parsed keys are forwarded; id is handled separately so it is sent as an
        ' integer.
        For Each k As String In New String() {"mail", "year", "haki", "sub", "sub2", _
                               "hak", "hak2", "hak2ne", "share", "sido", "school", "keyword", "fye"}
            If w.ContainsKey(k) Then body(k) = w(k)
        Next
        If w.ContainsKey("id") Then body("id") = CInt(w("id"))
        body("groupYe") = groupYe
        ' Order falls back to fsun unless the WHERE body contains order by lastdate, and results
        ' are capped at 5000 rows.
        body("order") = If(orderLast, "lastdate", "fsun")
        body("limit") = 5000
        ' A side effect on shared state: later inserts and deletes without fmail reuse this mail.
        If w.ContainsKey("mail") Then 내메일추적 = w("mail")
        Return Post("/api/ye/query", body)
    End Function

    Private Shared Function MailFallback() As String
        ' The tracked mail wins; otherwise Module_Main.내메일 is read, and any exception there yields
        ' "".
        If 내메일추적 <> "" Then Return 내메일추적
        Try
            Return Module_Main.내메일
        Catch
            Return ""
        End Try
    End Function

    Private Function ExecDelete(ByVal Sql As String) As Boolean
        Dim gy As Boolean, ol As Boolean
        Dim w = ParseWhere(Sql, gy, ol)
        Dim d As Dictionary(Of String, Object)
        ' Delete by id sends id, mail and the fye condition when the WHERE has one.
        If w.ContainsKey("id") Then
            ' A delete by id always carries a mail, taken from the WHERE or from MailFallback.
            Dim b As New Dictionary(Of String, Object) From {{"id", CInt(w("id"))}, _
                     {"mail", If(w.ContainsKey("mail"), w("mail"), MailFallback())}}
            If w.ContainsKey("fye") Then b("fye") = w("fye")
            d = Post("/api/ye/deleteid", b)
        Else
            Dim b As New Dictionary(Of String, Object)()
            ' A bulk delete forwards only these conditions; hak, share, sido, school and keyword
            ' filters parsed from the WHERE are not sent.
            For Each k As String In New String() {"mail", "year", "haki", "sub", "sub2", "hak2", "hak2ne"}
                If w.ContainsKey(k) Then b(k) = w(k)
            Next
            If Not b.ContainsKey("mail") Then b("mail") = MailFallback()
            d = Post("/api/ye/delete", b)
        End If
        Return d IsNot Nothing AndAlso Ok(d)
    End Function

    Private Function ExecInsert(ByVal Sql As String) As Boolean
        ' Singleline lets values span lines, and the greedy values group runs to the last closing
        ' parenthesis at the end.
        Dim m = System.Text.RegularExpressions.Regex.Match(Sql, _
            "insert\s+into\s+tb_ye\s*\((.*?)\)\s*values\s*\((.*)\)\s*$", _
            System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
        If Not m.Success Then LastError = "INSERT 형식" : Return False
        ' Columns are lowercased so the Select Case below matches regardless of how the SQL
        ' spelled them.
        Dim cols() As String = m.Groups(1).Value.Split(","c).Select(Function(x) x.Trim().ToLower()).ToArray()
        Dim vals As List(Of String) = SplitValues(m.Groups(2).Value)
        ' Any token SplitValues skips, such as NULL, causes a mismatch: five columns with one NULL
        ' value gives "5/4".
        If cols.Length <> vals.Count Then
            LastError = "INSERT 열/값 수 불일치 " & cols.Length & "/" & vals.Count
            Return False
        End If
        Dim row As New Dictionary(Of String, Object)()
        ' extra holds request-level fields and row holds the record; the payload becomes mail,
        ' year and so on plus rows: [row].
        Dim extra As New Dictionary(Of String, Object)()
        For i As Integer = 0 To cols.Length - 1
            Dim v As String = vals(i), c As String = cols(i)
            Select Case c
                Case "fmail" : extra("mail") = v
                Case "fyear" : extra("year") = v
                Case "fsido" : extra("sido") = v
                Case "fschool" : extra("school") = v
                Case "fhaki" : extra("haki") = v
                Case "fhak" : row("hak") = v
                Case "fhak2" : row("hak2") = v
                ' A non-numeric fsun is sent as 0, because n keeps its default when TryParse
                ' fails.
                Case "fsun" : Dim n As Integer : Integer.TryParse(v, n) : row("sun") = n
                Case "fsub" : row("sub") = v
                Case "fsub2" : row("sub2") = v
                Case "fsub3" : row("sub3") = v
                Case "fyoung" : row("young") = v
                Case "fdan" : row("dan") = v
                Case "fye" : row("ye") = v
                Case "fye2" : row("ye2") = v
                Case "fshare" : row("share") = v
                Case "lastdate" : row("lastdate") = v
            End Select
        Next
        If Not extra.ContainsKey("mail") Then extra("mail") = MailFallback()
        extra("rows") = New Object() {row}
        Dim d = Post("/api/ye/insert", extra)
        Return d IsNot Nothing AndAlso Ok(d)
    End Function

    Private Shared Function SplitValues(ByVal s As String) As List(Of String)
        ' Only quoted strings, with '' as an escaped quote, and bare numbers starting with a digit
        ' or minus are collected. For 'a''b', 12, -3 the result is a'b, 12 and -3; commas, spaces
        ' and unquoted words are skipped.
        Dim r As New List(Of String)()
        Dim t As String = If(s, "")
        Dim sb As New StringBuilder()
        Dim inq As Boolean = False
        Dim i As Integer = 0
        While i < t.Length
            Dim c As Char = t(i)
            If inq Then
                If c = "'"c Then
                    If i + 1 < t.Length AndAlso t(i + 1) = "'"c Then
                        sb.Append("'"c) : i += 1
                    Else
                        inq = False : r.Add(sb.ToString()) : sb.Clear()
                    End If
                Else
                    sb.Append(c)
                End If
            Else
                If c = "'"c Then
                    inq = True
                ElseIf Char.IsDigit(c) OrElse c = "-"c Then
                    Dim k As Integer = i + 1
                    While k < t.Length AndAlso Char.IsDigit(t(k)) : k += 1 : End While
                    ' i is set to the last digit because the loop adds 1 after this branch.
                    r.Add(t.Substring(i, k - i)) : i = k - 1
                End If
            End If
            i += 1
        End While
        Return r
    End Function

    Private Shared Function ToRows(ByVal o As Object) As List(Of Object())
        Dim r As New List(Of Object())()
        ' A non-enumerable rows value gives an empty list, and non-enumerable entries are skipped
        ' rather than added as empty rows.
        Dim e = TryCast(o, System.Collections.IEnumerable)
        If e Is Nothing Then Return r
        For Each rowObj In e
            Dim inner = TryCast(rowObj, System.Collections.IEnumerable)
            If inner Is Nothing Then Continue For
            Dim lst As New List(Of Object)()
            For Each c In inner : lst.Add(c) : Next
            r.Add(lst.ToArray())
        Next
        Return r
    End Function

    Private Function Post(ByVal path As String, ByVal body As Object) As Dictionary(Of String, Object)
        Try
            Dim json As String = js.Serialize(body)
            Dim req = CType(WebRequest.Create(BaseUrl & path), HttpWebRequest)
            req.Method = "POST"
            req.ContentType = "application/json; charset=utf-8"
            ' The key travels in a custom header on every request, and a reply must arrive within
            ' 30 seconds.
            req.Headers("X-Edu-Key") = ApiKey
            req.Timeout = 30000
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(json)
            req.ContentLength = bytes.Length
            Using st = req.GetRequestStream() : st.Write(bytes, 0, bytes.Length) : End Using
            Using res = CType(req.GetResponse(), HttpWebResponse)
                Using sr As New StreamReader(res.GetResponseStream(), Encoding.UTF8)
                    Dim txt As String = sr.ReadToEnd()
                    Dim d = js.Deserialize(Of Dictionary(Of String, Object))(txt)
                    ' LastError takes the server's msg only on a failed reply; success leaves
                    ' whatever the caller set.
                    If Not Ok(d) AndAlso d.ContainsKey("msg") Then LastError = Convert.ToString(d("msg"))
                    Return d
                End Using
            End Using
        Catch ex As Exception
            Dim wex = TryCast(ex, WebException)
            ' An error response is closed to release the connection, and Nothing is returned,
            ' which every caller treats as failure.
            If wex IsNot Nothing AndAlso wex.Response IsNot Nothing Then wex.Response.Close()
            LastError = ex.Message
            Return Nothing
        End Try
    End Function
End Class
