Imports System.IO
Imports System.Net
Imports System.Text


''' <summary>
''' Class_Data_Safe posts SQL text as an HTTP form to a server script and lets the caller walk the
''' reply as records. Fields xData and xIndex form a cursor shared by ExecuteRead/ExecuteReadTarget,
''' ReadNext, Read and Close. Call ExecuteRead first, then ReadNext before each group of Read calls,
''' then Close to reset.
''' </summary>
Public Class Class_Data_Safe
    ''' <summary>
    ''' Records split on Chr(&amp;H3); the last piece is treated as a trailer, so a reply "a·b␃c·d␃"
    ''' gives three elements and only indexes 0 and 1 are visited.
    ''' </summary>
    Public xData() As String
    ''' <summary>
    ''' Current record position; -1 means ReadNext has not been called since the last reset.
    ''' </summary>
    Private xIndex As Integer

    Public Sub New()
        ' TLS1.0, TLS1.1, TLS1.2로 API 통신할 수 있도록 ServicePointManager 지정
        ' 지정 하지않으면 에러 발생됨.
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12
        ' 서버 인증서에 오류가 없을 때만 통신 허용
        ServicePointManager.ServerCertificateValidationCallback = Function(se As Object, cert As System.Security.Cryptography.X509Certificates.X509Certificate, chain As System.Security.Cryptography.X509Certificates.X509Chain, sslerror As System.Net.Security.SslPolicyErrors) sslerror = System.Net.Security.SslPolicyErrors.None
    End Sub

    ''' <summary>
    ''' Type "1" posts a statement; success is judged only by the reply's first character being "1".
    ''' </summary>
    Public Function Execute(ByVal Sql As String) As Boolean
        Try

            Dim strReceiveData As String = Send("1", Sql)

            ' Mid$ on an empty reply returns an empty string, so a failed Send gives False here
            ' without throwing.
            If Mid$(strReceiveData, 1, 1) = "1" Then Return True Else Return False
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same as Execute but posts to the query.php script under the given Url instead of the sqlUrl
    ''' endpoint.
    ''' </summary>
    Public Function ExecuteTarget(ByVal Sql As String, ByVal Url As String) As Boolean
        Try

            Dim strReceiveData As String = Send_Target("1", Sql, Url)

            If Mid$(strReceiveData, 1, 1) = "1" Then Return True Else Return False
        Catch
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Type "2" fetches rows; an empty reply returns False, so "no rows" and "request failed" look
    ''' the same to the caller.
    ''' </summary>
    Public Function ExecuteRead(ByVal Sql As String) As Boolean
        Try
            ' The cursor is reset before sending, but xData keeps the previous result if the
            ' request fails.
            xIndex = -1
            Dim strReceiveData As String = Send("2", Sql)
            If strReceiveData = String.Empty Then
                Return False
            Else
                xData = Split(strReceiveData, Chr(&H3), ,)
                Return True
            End If
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same as ExecuteRead but sent through Send_Target to the given Url.
    ''' </summary>
    Public Function ExecuteReadTarget(ByVal Sql As String, ByVal Url As String) As Boolean
        Try
            xIndex = -1
            Dim strReceiveData As String = Send_Target("2", Sql, Url)
            If strReceiveData = String.Empty Then
                Return False
            Else
                xData = Split(strReceiveData, Chr(&H3), ,)
                Return True
            End If
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads only the first field of the reply, split on Chr(&amp;H7F); for example "42·␃" gives
    ''' "42", so 42 is returned. It never touches xData or xIndex.
    ''' </summary>
    Public Function ExecuteCount(ByVal Sql As String) As Integer
        Try

            Dim strReceiveData As String = Send("2", Sql)
            If strReceiveData = String.Empty Then
                Return 0
            Else
                Dim xField() As String = Split(strReceiveData, Chr(&H7F), ,)
                ' A non-numeric first field makes CInt throw, which the Catch turns into 0.
                Return CInt(xField(0))
            End If
        Catch
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Same as ExecuteCount but sent through Send_Target to the given Url.
    ''' </summary>
    Public Function ExecuteTargetCount(ByVal Sql As String, ByVal Url As String) As Integer
        Try

            Dim strReceiveData As String = Send_Target("2", Sql, Url)
            If strReceiveData = String.Empty Then
                Return 0
            Else
                Dim xField() As String = Split(strReceiveData, Chr(&H7F), ,)
                Return CInt(xField(0))
            End If
        Catch
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' The current record is split again on every call. If xIndex is -1, xData is Nothing or Field
    ''' is out of range, the resulting exception yields String.Empty, indistinguishable from a real
    ''' empty field.
    ''' </summary>
    Public Function Read(ByVal Field As Integer) As String
        Try
            Dim xField() As String = Split(xData(xIndex), Chr(&H7F), ,)
            Return xField(Field)
        Catch
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' The index advances before the check, and the Length - 2 bound skips the trailing piece left
    ''' by Split. If xData is Nothing, Length throws and False is returned with xIndex already
    ''' incremented.
    ''' </summary>
    Public Function ReadNext() As Boolean
        Try

            xIndex += 1
            If xIndex <= xData.Length - 2 Then
                Return True
            Else
                Return False
            End If
        Catch
            Return False
        End Try
    End Function

    Public Function Close() As Boolean
        Try
            xIndex = -1
            ' This leaves a one-element array, so the next ReadNext tests 0 <= -1 and returns
            ' False.
            ReDim xData(0)
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Backslashes are doubled before quotes are escaped, so the backslash added for a quote is not
    ''' doubled again; O'Re\x becomes O\'Re\\x.
    ''' </summary>
    Public Function AddSlash(ByVal Data As String) As String
        Return Replace(Replace(Data, "\", "\\"), "'", "\'")
    End Function

    ''' <summary>
    ''' Converts the text to UTF-8 bytes, then Base64. Decode reverses this.
    ''' </summary>
    Public Function Encode(ByVal Data As String) As String
        Return Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(Data))

    End Function

    ''' <summary>
    ''' There is no Try here, so input that is not Base64 throws FormatException to the caller.
    ''' </summary>
    Public Function Decode(ByVal Data As String) As String
        Return Text.Encoding.UTF8.GetString(Convert.FromBase64String(Data))
    End Function

    ''' <summary>
    ''' Builds a form body of type and URL-encoded SQL and posts it to query_secure.php under
    ''' sqlUrl, sending sqlUrl again as the SCODE header. Returns the UTF-8 reply body, or
    ''' String.Empty on any exception.
    ''' </summary>
    Private Function Send(ByVal Type As String, ByVal Sql As String) As String
        Dim bytedata As Byte() = UTF8Encoding.UTF8.GetBytes("type=" & Type & "&query=" & WebUtility.UrlEncode(Sql))

        Try

            Dim req As HttpWebRequest = TryCast(HttpWebRequest.Create(sqlUrl & "query_secure.php"), HttpWebRequest)
            req.ContentType = "application/x-www-form-urlencoded;charset=UTF-8"
            req.Headers.Add("SCODE", sqlUrl)
            req.Method = "POST"
            ' ContentLength must equal the byte count written below, or the request stream will
            ' reject the write.
            req.ContentLength = bytedata.Length

            Using stream As Stream = req.GetRequestStream()
                stream.Write(bytedata, 0, bytedata.Length)
                stream.Close()
            End Using

            Using response As HttpWebResponse = TryCast(req.GetResponse(), HttpWebResponse)
                Using sr As New StreamReader(response.GetResponseStream, System.Text.Encoding.GetEncoding("UTF-8"))
                    Dim result As String = sr.ReadToEnd()
                    sr.Close()
                    response.Close()
                    Return result
                End Using
            End Using
        Catch ex As Exception
            Dim wex = TryCast(ex, WebException)
            ' HTTP error statuses arrive as WebException carrying a response; closing it releases
            ' the connection, and the error body is dropped so callers see an empty reply.
            If wex IsNot Nothing AndAlso wex.Response IsNot Nothing Then wex.Response.Close()
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Same as Send, except it posts to query.php under targetUrl and sends targetUrl as the SCODE
    ''' header.
    ''' </summary>
    Private Function Send_Target(ByVal Type As String, ByVal Sql As String, ByVal targetUrl As String) As String
        Dim bytedata As Byte() = UTF8Encoding.UTF8.GetBytes("type=" & Type & "&query=" & WebUtility.UrlEncode(Sql))

        Try

            Dim req As HttpWebRequest = TryCast(HttpWebRequest.Create(targetUrl & "query.php"), HttpWebRequest)
            req.ContentType = "application/x-www-form-urlencoded;charset=UTF-8"
            req.Headers.Add("SCODE", targetUrl)
            req.Method = "POST"
            req.ContentLength = bytedata.Length

            Using stream As Stream = req.GetRequestStream()
                stream.Write(bytedata, 0, bytedata.Length)
                stream.Close()
            End Using

            Using response As HttpWebResponse = TryCast(req.GetResponse(), HttpWebResponse)
                Using sr As New StreamReader(response.GetResponseStream, System.Text.Encoding.GetEncoding("UTF-8"))
                    Dim result As String = sr.ReadToEnd()
                    sr.Close()
                    response.Close()
                    Return result
                End Using
            End Using
        Catch ex As Exception
            Dim wex = TryCast(ex, WebException)
            If wex IsNot Nothing AndAlso wex.Response IsNot Nothing Then wex.Response.Close()
            Return String.Empty
        End Try
    End Function
End Class

''' <summary>
''' Class_Data uses the same cursor model and reply format as Class_Data_Safe but talks to a single
''' endpoint through its own Send, with no Target variants.
''' </summary>
Public Class Class_Data
    Public xData() As String
    Private xIndex As Integer

    Public Sub New()
        ' TLS1.0, TLS1.1, TLS1.2로 API 통신할 수 있도록 ServicePointManager 지정
        ' 지정 하지않으면 에러 발생됨.
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12
        ' 서버 인증서에 오류가 없을 때만 통신 허용
        ServicePointManager.ServerCertificateValidationCallback = Function(se As Object, cert As System.Security.Cryptography.X509Certificates.X509Certificate, chain As System.Security.Cryptography.X509Certificates.X509Chain, sslerror As System.Net.Security.SslPolicyErrors) sslerror = System.Net.Security.SslPolicyErrors.None
    End Sub

    ''' <summary>
    ''' Succeeds only when the reply begins with "1"; a failed request gives an empty reply and so
    ''' False.
    ''' </summary>
    Public Function Execute(ByVal Sql As String) As Boolean
        Try

            Dim strReceiveData As String = Send("1", Sql)

            If Mid$(strReceiveData, 1, 1) = "1" Then Return True Else Return False
        Catch
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Resets the cursor, then splits the rows on Chr(&amp;H3). An empty reply returns False and
    ''' keeps the earlier xData.
    ''' </summary>
    Public Function ExecuteRead(ByVal Sql As String) As Boolean
        Try
            xIndex = -1
            Dim strReceiveData As String = Send("2", Sql)
            If strReceiveData = String.Empty Then
                Return False
            Else
                xData = Split(strReceiveData, Chr(&H3), ,)
                Return True
            End If
        Catch
            Return False
        End Try
    End Function



    ''' <summary>
    ''' Returns CInt of the first Chr(&amp;H7F) field, or 0 on an empty reply or a non-numeric
    ''' value.
    ''' </summary>
    Public Function ExecuteCount(ByVal Sql As String) As Integer
        Try

            Dim strReceiveData As String = Send("2", Sql)
            If strReceiveData = String.Empty Then
                Return 0
            Else
                Dim xField() As String = Split(strReceiveData, Chr(&H7F), ,)
                Return CInt(xField(0))
            End If
        Catch
            Return 0
        End Try
    End Function


    ''' <summary>
    ''' Any bad index, field or missing data returns String.Empty instead of throwing.
    ''' </summary>
    Public Function Read(ByVal Field As Integer) As String
        Try
            Dim xField() As String = Split(xData(xIndex), Chr(&H7F), ,)
            Return xField(Field)
        Catch
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Advances first, then allows indexes up to Length - 2 so the trailing Split piece is never
    ''' visited.
    ''' </summary>
    Public Function ReadNext() As Boolean
        Try

            xIndex += 1
            If xIndex <= xData.Length - 2 Then
                Return True
            Else
                Return False
            End If
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Afterwards ReadNext returns False until another ExecuteRead succeeds.
    ''' </summary>
    Public Function Close() As Boolean
        Try
            xIndex = -1
            ReDim xData(0)
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Quotes are escaped after backslashes are doubled, for the same ordering reason as in
    ''' Class_Data_Safe.
    ''' </summary>
    Public Function AddSlash(ByVal Data As String) As String
        Return Replace(Replace(Data, "\", "\\"), "'", "\'")
    End Function

    Public Function Encode(ByVal Data As String) As String
        Return Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(Data))

    End Function

    ''' <summary>
    ''' Throws FormatException on non-Base64 input because there is no Try.
    ''' </summary>
    Public Function Decode(ByVal Data As String) As String
        Return Text.Encoding.UTF8.GetString(Convert.FromBase64String(Data))
    End Function

    ''' <summary>
    ''' Posts to queryvb6.php under sqlUrl with no SCODE header, and returns the reply or
    ''' String.Empty.
    ''' </summary>
    Private Function Send(ByVal Type As String, ByVal Sql As String) As String
        Dim bytedata As Byte() = UTF8Encoding.UTF8.GetBytes("type=" & Type & "&query=" & WebUtility.UrlEncode(Sql))
        Try
            ' CType throws InvalidCastException instead of returning Nothing; the Catch below
            ' turns that into an empty reply.
            Dim req As HttpWebRequest = CType(HttpWebRequest.Create(sqlUrl & "queryvb6.php"), HttpWebRequest)
            req.ContentType = "application/x-www-form-urlencoded;charset=UTF-8"
            req.Method = "POST"
            req.ContentLength = bytedata.Length
            Using stream As Stream = req.GetRequestStream()
                stream.Write(bytedata, 0, bytedata.Length)
                stream.Close()
            End Using
            Using response As HttpWebResponse = CType(req.GetResponse(), HttpWebResponse)
                Using sr As New StreamReader(response.GetResponseStream, System.Text.Encoding.GetEncoding("UTF-8"))
                    Dim result As String = sr.ReadToEnd()
                    sr.Close()
                    response.Close()
                    Return result
                End Using
            End Using
        Catch ex As Exception
            Dim wex = TryCast(ex, WebException)
            ' Closes the error response so its connection is freed before the empty string is
            ' returned.
            If wex IsNot Nothing AndAlso wex.Response IsNot Nothing Then wex.Response.Close()
            Return String.Empty
        End Try
    End Function

End Class
