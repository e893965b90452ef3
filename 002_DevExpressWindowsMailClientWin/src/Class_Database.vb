Imports System.Net.Sockets
Imports System.Text
Imports System.IO

Imports System.Web
Imports System.Security.Cryptography
Imports System.Math

''' <summary>
''' Exchanges requests with a server over one TCP socket opened by ServerConnect. ExecuteRead and
''' ExecuteReadNo load every row into xBuffer for ReadNext and Read, while the Ex methods step
''' through rows on the server.
''' </summary>
Public Class Class_Database
    Private UserSocket As Socket
    ''' <summary>
    ''' Key and IV are the same eight bytes; the provider's default CBC mode and PKCS7 padding apply
    ''' to every message and to EncryptBytes and Dec.
    ''' </summary>
    Private DES As New DESCryptoServiceProvider
    Private DESKey As Byte() = System.Text.Encoding.ASCII.GetBytes("ABCDEFGH")
    ''' <summary>
    ''' xField is the field count per row from the last load, and xBuffer holds all field values of
    ''' all rows, row after row, as one flat array.
    ''' </summary>
    Private xField As Integer
    Private xBuffer() As String
    ''' <summary>
    ''' xAddrR is the current row: 0 right after a load, and 1-based after the first ReadNext.
    ''' </summary>
    Private xAddrR, xAddrF As Integer
    Public Sub New()
        DES.Key = DESKey
        DES.IV = DESKey
    End Sub
    Private Function EncryptData(ByVal Data As String) As String
        Dim MS As MemoryStream
        Dim CS As CryptoStream
        Dim B(), O() As Byte

        If Data.Length = 0 Then Return String.Empty
        Try
            MS = New MemoryStream
            CS = New CryptoStream(MS, DES.CreateEncryptor, CryptoStreamMode.Write)
            B = System.Text.Encoding.UTF8.GetBytes(Data)
            CS.Write(B, 0, B.Length)
            CS.FlushFinalBlock()
            CS.Dispose()
            O = MS.ToArray
            Return Convert.ToBase64String(O)
        Catch
        End Try
        Return String.Empty
    End Function
    ''' <summary>
    ''' GetBuffer returns the stream's whole internal buffer, whose unused capacity decodes to NUL
    ''' characters, so every Chr(0) is stripped from the text.
    ''' </summary>
    Private Function DecryptData(ByVal Data As String) As String
        Dim MS As MemoryStream
        Dim CS As CryptoStream
        Dim B() As Byte

        If Data.Length = 0 Then Return String.Empty
        Try
            MS = New MemoryStream
            CS = New CryptoStream(MS, DES.CreateDecryptor, CryptoStreamMode.Write)
            B = Convert.FromBase64String(Data)
            CS.Write(B, 0, B.Length)
            CS.FlushFinalBlock()
            CS.Dispose()

            Return Replace(System.Text.Encoding.UTF8.GetString(MS.GetBuffer), Chr(0), "")
        Catch
        End Try
        Return String.Empty
    End Function
    ''' <summary>
    ''' Opens an IPv4 TCP connection to the host from Services.ServerSettings.Value on port
    ''' MessengerServerPortNo; any failure returns False.
    ''' </summary>
    Public Function ServerConnect() As Boolean
        Try
            UserSocket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            UserSocket.Connect(Services.ServerSettings.Value("MessengerHost", MessengerServerIP), MessengerServerPortNo)
            Return True
        Catch
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Returns False when no socket is open, since closing Nothing throws inside the Try.
    ''' </summary>
    Public Function ServerDisconnect() As Boolean
        Try
            UserSocket.Close()
            UserSocket = Nothing
            Return True
        Catch
        End Try
        Return False
    End Function
    ''' <summary>
    ''' The two-letter code stays plain and only the rest is encrypted. Example: "MD" &amp; sql is
    ''' sent as "MCMD", then Base64 of the encrypted sql, then Chr(127); a bare "MA" becomes "MCMA"
    ''' &amp; Chr(127). Base64 never contains byte 127, so the terminator is unambiguous. Send
    ''' errors are swallowed and show up only as a failed receive.
    ''' </summary>
    Private Sub SocketSendData(ByVal Data As String)
        Dim B() As Byte

        Try
            Data = Mid(Data, 1, 2) & EncryptData(Mid(Data, 3))
            B = System.Text.Encoding.UTF8.GetBytes("MC" & Data & Chr(127))
            UserSocket.Send(B, 0, B.Length, SocketFlags.None)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Collects chunks until the data so far ends with byte 127, then decodes everything except
    ''' that byte. Only frame type "MS" in characters 1-2 is returned. Characters 3-5 stay plain,
    ''' and the rest is decrypted unless characters 3-4 are "MM". A closed connection or an error
    ''' closes the socket and returns an empty string.
    ''' </summary>
    Private Function SocketReceiveData() As String
        Dim B(), O() As Byte
        Dim R As Integer
        Dim TR As Integer
        Dim Data As String
        Dim Type, AES As String

        ReDim B(196605) : ReDim O(-1)
        Try
            Do While True
                R = UserSocket.Receive(B, 0, B.Length, SocketFlags.None)
                If R = 0 Then Exit Do
                TR = TR + R
                ReDim Preserve O(TR - 1)
                Array.Copy(B, 0, O, TR - R, R)
                ' A chunk that ends before the terminator keeps the loop reading into the growing
                ' O array.
                If O(TR - 1) <> 127 Then Continue Do
                Data = System.Text.Encoding.UTF8.GetString(O, 0, O.Length - 1)

                Type = Mid(Data, 1, 2)
                AES = Mid(Data, 3, 3)
                If Mid(AES, 1, 2) = "MM" Then
                    AES = AES & Mid(Data, 6)
                Else
                    AES = AES & DecryptData(Mid(Data, 6))
                End If

                Select Case Type
                    Case "MS"
                        Return AES
                End Select
            Loop
        Catch
        End Try
        If UserSocket IsNot Nothing Then UserSocket.Close()
        Return String.Empty
    End Function
    ''' <summary>
    ''' Like the other request methods, this succeeds only when the reply repeats the request code
    ''' in characters 1-2 and character 4, the first body character, is "1".
    ''' </summary>
    Public Function Connect() As Boolean
        Dim Data As String

        SocketSendData("MA")
        Data = SocketReceiveData()
        If Data Is Nothing Then Return False
        If Mid(Data, 1, 2) = "MA" Then
            If Mid(Data, 4, 1) = "1" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    Public Function DisConnect() As Boolean
        Dim Data As String

        SocketSendData("MB")
        Data = SocketReceiveData()
        If Data Is Nothing Then Return False
        If Mid(Data, 1, 2) = "MB" Then
            If Mid(Data, 4, 1) = "1" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    Public Function Close() As Boolean
        Dim Data As String

        SocketSendData("MC")
        Data = SocketReceiveData()
        If Data Is Nothing Then Return False
        If Mid(Data, 1, 2) = "MC" Then
            If Mid(Data, 4, 1) = "1" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    Public Function Execute(ByVal SqlString As String) As Boolean
        Dim Data As String

        SocketSendData("MD" & SqlString)
        Data = SocketReceiveData()
        If Data Is Nothing Then Return False
        If Mid(Data, 1, 2) = "MD" Then
            If Mid(Data, 4, 1) = "1" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Reply layout: character 4 is the status, characters 5-7 are the field count read with Val,
    ''' and from character 8 the field values are separated by Chr(4). xAddrR is reset so the first
    ''' ReadNext selects row 1.
    ''' </summary>
    Public Function ExecuteRead(ByVal SqlString As String) As Boolean
        Dim Data As String

        SocketSendData("ME" & SqlString)
        Data = SocketReceiveData()
        If Data Is Nothing Then Return False
        If Mid(Data, 1, 2) = "ME" Then
            If Mid(Data, 4, 1) = "1" Then
                xAddrR = 0
                xField = Val(Mid(Data, 5, 3))
                xBuffer = Split(Mid(Data, 8), Chr(4))
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Loads the same way as ExecuteRead, but SocketReceiveData leaves the MM reply body
    ''' undecrypted.
    ''' </summary>
    Public Function ExecuteReadNo(ByVal SqlString As String) As Boolean
        Dim Data As String

        SocketSendData("MM" & SqlString)
        Data = SocketReceiveData()
        If Data Is Nothing Then Return False
        If Mid(Data, 1, 2) = "MM" Then
            If Mid(Data, 4, 1) = "1" Then
                xAddrR = 0
                xField = Val(Mid(Data, 5, 3))
                xBuffer = Split(Mid(Data, 8), Chr(4))
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Only reports success; rows are then fetched one at a time from the server with ReadNextEx
    ''' and ReadEx, not from xBuffer.
    ''' </summary>
    Public Function ExecuteReadEx(ByVal SqlString As String) As Boolean
        Dim Data As String

        SocketSendData("MK" & SqlString)
        Data = SocketReceiveData()
        If Data Is Nothing Then Return False
        If Mid(Data, 1, 2) = "MK" Then
            If Mid(Data, 4, 1) = "1" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' No reply gives -1, and a different reply code gives 0 via False. Otherwise the text from
    ''' character 4 is converted to Integer, which throws if it is not numeric.
    ''' </summary>
    Public Function ExecuteCount(ByVal SqlString As String) As Integer
        Dim Data As String

        SocketSendData("MF" & SqlString)
        Data = SocketReceiveData()
        If String.IsNullOrEmpty(Data) Then Return -1
        If Mid(Data, 1, 2) = "MF" Then
            Return Mid(Data, 4)
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Example: with xField 3 and the second row current (xAddrR 2), field 1 is at index (2 - 1) ×
    ''' 3 + 1 = 4. Before any ReadNext the index is negative, so the exception is caught and an
    ''' empty string is returned.
    ''' </summary>
    Public Function Read(ByVal FieldNumber As Integer) As String
        Dim Addr As Integer

        Try
            If FieldNumber > xField - 1 Then Return ""
            Addr = (xAddrR - 1) * xField + FieldNumber
            Return xBuffer(Addr)
        Catch
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Returns the reply text from character 4, or an empty string when the reply code does not
    ''' match.
    ''' </summary>
    Public Function ReadEx() As String
        Dim Data As String

        SocketSendData("ML")
        Data = SocketReceiveData()
        If Data Is Nothing Then Return ""
        If Mid(Data, 1, 2) = "ML" Then
            Return Mid(Data, 4)
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Row n exists when xBuffer has an element at index n × xField. Example: two rows of two
    ''' fields with a trailing Chr(4) split into five elements; xAddrR 1 and 2 test 4 ≥ 2 and 4 ≥ 4,
    ''' both true, and 3 tests 4 ≥ 6, false.
    ''' </summary>
    Public Function ReadNext() As Boolean
        Try
            xAddrR += 1 : If xBuffer.Length - 1 >= xAddrR * xField Then Return True
        Catch
        End Try
        Return False
    End Function
    Public Function ReadNextEx() As Boolean
        Dim Data As String

        SocketSendData("MH")
        Data = SocketReceiveData()
        If Data Is Nothing Then Return False
        If Mid(Data, 1, 2) = "MH" Then
            If Mid(Data, 4, 1) = "1" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Handles the reply the same way as ExecuteCount, with request code MI; ExecuteMaxB below uses
    ''' MJ.
    ''' </summary>
    Public Function ExecuteMaxA(ByVal SqlString As String) As Integer
        Dim Data As String

        SocketSendData("MI" & SqlString)
        Data = SocketReceiveData()
        If String.IsNullOrEmpty(Data) Then Return -1
        If Mid(Data, 1, 2) = "MI" Then
            Return Mid(Data, 4)
        Else
            Return False
        End If
    End Function
    Public Function ExecuteMaxB(ByVal SqlString As String) As Integer
        Dim Data As String

        SocketSendData("MJ" & SqlString)
        Data = SocketReceiveData()
        If String.IsNullOrEmpty(Data) Then Return -1
        If Mid(Data, 1, 2) = "MJ" Then
            Return Mid(Data, 4)
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Encrypts raw bytes with the same DES settings as the messages and returns Base64, or Nothing
    ''' on any error.
    ''' </summary>
    Public Function EncryptBytes(ByVal Data() As Byte) As String
        Dim O() As Byte
        Dim MS As MemoryStream
        Dim CS As CryptoStream

        Try
            MS = New MemoryStream
            CS = New CryptoStream(MS, DES.CreateEncryptor, CryptoStreamMode.Write)
            CS.Write(Data, 0, Data.Length)
            CS.FlushFinalBlock()
            CS.Dispose()
            O = MS.ToArray
            Return Convert.ToBase64String(O)
        Catch
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Reverses EncryptBytes. ToArray returns only the written bytes, so no NUL stripping is needed
    ''' as in DecryptData. Invalid Base64 or padding returns Nothing.
    ''' </summary>
    Public Function Dec(ByVal Data As String) As Byte()
        Dim O(), B() As Byte
        Dim MS As MemoryStream
        Dim CS As CryptoStream

        Try
            MS = New MemoryStream
            CS = New CryptoStream(MS, DES.CreateDecryptor, CryptoStreamMode.Write)
            B = Convert.FromBase64String(Data)
            CS.Write(B, 0, B.Length)
            CS.FlushFinalBlock()
            CS.Dispose()
            O = MS.ToArray
            Return O
        Catch
        End Try
        Return Nothing
    End Function
End Class
