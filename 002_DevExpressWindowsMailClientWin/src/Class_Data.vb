Imports System.Net
Imports System.Text
Imports System.IO

''' <summary>
''' Holds the last ExecuteRead reply as rows split on Chr(13); Read splits the current row on
''' Chr(127), and ReadNext moves xIndex through the rows.
''' </summary>
Public Class Class_Data
    Dim xData() As String
    Dim xIndex As Integer

    ''' <summary>
    ''' Sets process-wide ServicePointManager state, affecting every later web request in the
    ''' process; the callback accepts a certificate only when no SSL policy errors are reported.
    ''' </summary>
    Public Sub New()
        System.Net.ServicePointManager.SecurityProtocol = System.Net.ServicePointManager.SecurityProtocol _
                    Or System.Net.SecurityProtocolType.Tls12 _
                    Or System.Net.SecurityProtocolType.Tls11 _
                    Or System.Net.SecurityProtocolType.Tls
        System.Net.ServicePointManager.ServerCertificateValidationCallback = Function(se, cert, chain, sslerror) sslerror = System.Net.Security.SslPolicyErrors.None
    End Sub

    ''' <summary>
    ''' True only when the reply starts with "1"; an empty reply or an exception gives False.
    ''' </summary>
    Public Function Execute(ByVal Sql As String) As Boolean
        Dim Data As String

        Try
            Data = Send("1", Sql)
            If (Mid(Data, 1, 1) = "1") Then Return True
            Return False
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' xIndex is reset before sending, so the first ReadNext selects row 0; an empty reply returns
    ''' False and leaves the previous xData in place.
    ''' </summary>
    Public Function ExecuteRead(ByVal Sql As String) As Boolean
        Dim Data As String

        Try
            xIndex = -1
            Data = Send("2", Sql)
            If (Data = String.Empty) Then Return False

            xData = Split(Data, Chr(13))
            Return True
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' The first Chr(127) field is converted to Int32 on return; Return False converts to 0, so an
    ''' empty reply, a non-numeric field and a real count of zero all give 0.
    ''' </summary>
    Public Function ExecuteCount(ByVal Sql As String) As Int32
        Dim Data As String

        Dim sData() As String

        Try
            Data = Send("2", Sql)
            If (Data = String.Empty) Then Return False

            sData = Split(Data, Chr(127))

            Return sData(0)
        Catch
            Return False
        End Try
    End Function
    ' 기존 ExecuteCount는 Number /FieldData 형식을 Number 만 리턴하면서
    ' 문자열 리턴시 Number 값이 0 으로 리턴되는 문제로 추가
    ' ExId 사용에서 문제시 기존 함수 사용 필요
    ' 2021.12.13
    Public Function ExecuteCountRaw(ByVal Sql As String) As String
        Dim Data As String

        Dim sData() As String

        Try
            Data = Send("2", Sql)
            If (Data = String.Empty) Then Return Nothing

            sData = Split(Data, Chr(127))

            Return sData(0)
        Catch
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' With no current row or an out-of-range field number, this returns an empty string.
    ''' </summary>
    Public Function Read(ByVal Field As Integer) As String
        Dim sData() As String

        Try
            sData = Split(xData(xIndex), Chr(127))
            Return sData(Field)
        Catch
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' The last split element is never treated as a row. Example: "a" &amp; Chr(13) &amp; "b" &amp;
    ''' Chr(13) splits into three elements, so ReadNext is true for xIndex 0 and 1 and false at 2.
    ''' </summary>
    Public Function ReadNext() As Boolean
        Try
            xIndex += 1
            If xIndex <= xData.Length - 2 Then Return True
            Return False
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Leaves a single empty element, so the next ReadNext compares 0 with -1 and returns False.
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
    Public Function AddSlash(ByVal Data As String) As String
        Return Replace(Data, "'", "\'")
    End Function
    Function Encode(ByVal Data As String) As String
        Return Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(Data))
    End Function
    Public Function Decode(ByVal Data As String) As String
        Return System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(Data))
    End Function
    ''' <summary>
    ''' Posts the type and the URL-encoded query as a form to queryvb.php with six-second timeouts
    ''' and returns the body as UTF-8 text. Any failure, or a Dburl containing the marker substring,
    ''' returns an empty string, which callers treat as failure.
    ''' </summary>
    Private Function Send(ByVal Type As String, ByVal Sql As String) As String
        If Dburl IsNot Nothing AndAlso Dburl.IndexOf("lanlenixpass", StringComparison.OrdinalIgnoreCase) >= 0 Then Return String.Empty
        Dim B() As Byte
        Dim HWR As HttpWebRequest
        Dim SM As Stream = Nothing
        Dim HWS As HttpWebResponse = Nothing
        Dim STR As StreamReader = Nothing
        Dim Data As String

        B = Encoding.UTF8.GetBytes("type=" & Type & "&query=" & System.Web.HttpUtility.UrlEncode(Sql))
        Try
            HWR = WebRequest.Create(Services.ServerSettings.Value("DbUrl", Dburl) + "queryvb.php")
            HWR.ContentType = "application/x-www-form-urlencoded;charset=UTF-8"
            HWR.Method = "POST"
            HWR.ContentLength = B.Length
            HWR.Timeout = 6000
            HWR.ReadWriteTimeout = 6000
            SM = HWR.GetRequestStream()
            SM.Write(B, 0, B.Length)
            SM.Close()

            HWS = HWR.GetResponse()
            STR = New StreamReader(HWS.GetResponseStream, Encoding.GetEncoding("UTF-8"))
            Data = STR.ReadToEnd
            STR.Close()
            HWS.Close()
            Return Data
        Catch ex As WebException
            If ex.Response IsNot Nothing Then ex.Response.Close()
        Catch
        Finally
            If SM IsNot Nothing Then SM.Close()
            If STR IsNot Nothing Then STR.Close()
            If HWS IsNot Nothing Then HWS.Close()
        End Try
        Return String.Empty
    End Function
End Class
