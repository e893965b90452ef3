Imports System.Net.Sockets
Imports System.Text
Imports System.IO
Imports System.Security.Cryptography

Public Class Class_Database
    Private UserSocket As System.Net.Sockets.Socket
    ''' <summary>
    ''' Accumulates received bytes until a frame's 0x7F terminator arrives. TotalReceiveBufferSize
    ''' holds its length and is reset to 0 once a frame is decoded, so the next Array.Resize starts
    ''' the buffer over.
    ''' </summary>
    Private TotalReceiveBuffer As Byte()
    Private TotalReceiveBufferSize As Integer

    ''' <summary>
    ''' Holds the bytes from one Receive call. VB array bounds are inclusive, so it has 65536 bytes.
    ''' </summary>
    Private InternalReceiveBuffer(65535) As Byte

    '암호화를 위한 정의
    Private DES As New DESCryptoServiceProvider
    Private DESKey As Byte() = Encoding.ASCII.GetBytes("ABCDEFGH") '8바이트

    ''' <summary>
    ''' Result-set state that ExecuteRead fills and ReadNext and Read walk: xField is the column
    ''' count, xBuffer holds every cell row after row, and xAddrR is the 1-based current row (0
    ''' before the first ReadNext).
    ''' </summary>
    Private xField As Integer
    Private xBuffer As String()
    Private xAddrR As Integer
    Private xAddrF As Integer
    Public Sub New()
        ' The same 8 bytes serve as both key and IV, so both ends must use identical values for
        ' DecryptData to recover the peer's text.
        DES.Key = DESKey
        DES.IV = DESKey
    End Sub

    Private Function EncryptData(Data As String) As String
        Dim MemoryStream As New MemoryStream()
        Dim CryptoStream As CryptoStream
        Dim Temp As Byte()

        Try
            CryptoStream = New CryptoStream(MemoryStream, DES.CreateEncryptor, CryptoStreamMode.Write)
            Temp = Encoding.UTF8.GetBytes(Data)
            CryptoStream.Write(Temp, 0, Temp.Length)
            ' FlushFinalBlock writes the padded last block; without it the tail of Data would be
            ' missing from the output.
            CryptoStream.FlushFinalBlock()
            CryptoStream.Dispose()
            Return Convert.ToBase64String(MemoryStream.ToArray())
        Catch ex As Exception
            ' Any failure yields an empty string, which is then sent as an empty payload.
            Return ""
        End Try
    End Function

    Private Function DecryptData(Data As String) As String
        Dim MemoryStream As New MemoryStream()
        Dim CryptoStream As CryptoStream
        Dim Temp As Byte()

        Try
            CryptoStream = New CryptoStream(MemoryStream, DES.CreateDecryptor, CryptoStreamMode.Write)
            Temp = Convert.FromBase64String(Data)
            CryptoStream.Write(Temp, 0, Temp.Length)
            CryptoStream.FlushFinalBlock()
            CryptoStream.Dispose()
            ' GetBuffer returns the stream's whole internal array, which can be longer than the
            ' data written and is zero-filled, so Chr(0) characters are stripped.
            Return Replace(Encoding.UTF8.GetString(MemoryStream.GetBuffer), Chr(0), "")
        Catch ex As Exception
            ' Invalid Base64 or bad padding lands here and yields an empty string.
            Return ""
        End Try
    End Function

    Public Function ServerConnect() As Boolean
        Try
            UserSocket = New System.Net.Sockets.Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            UserSocket.Connect(MessengerServerIP, MessengerServerPortNo)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function ServerDisconnect() As Boolean
        Try
            UserSocket.Close()
            UserSocket = Nothing
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends "MC", then two clear sub-command characters, then the rest as Base64 ciphertext, then
    ''' byte 0x7F. Base64 never produces 0x7F, so the terminator cannot appear inside the payload.
    ''' Send errors are swallowed, so the following receive reports the failure.
    ''' </summary>
    Private Sub SocketSendData(Data As String)
        Dim TempSendData As Byte()

        Try
            'Data의 처음 두 글자는 서브명령어 번호이며, 암호화를 해서는 안됩니다. 
            Data = Mid(Data, 1, 2) & EncryptData(Mid(Data, 3))
            TempSendData = Encoding.UTF8.GetBytes("MC" & Data & Chr(127))
            UserSocket.Send(TempSendData, 0, TempSendData.Length, SocketFlags.None)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Blocks until a frame starting with "MS" arrives, skipping frames with any other prefix.
    ''' Returns Nothing when the socket is absent or disconnected, and an empty string after an
    ''' exception.
    ''' </summary>
    Private Function SocketReceiveData() As String
        Dim ReceiveString As String
        Dim CommandNumber As String
        Dim ReceiveLength As Integer
        Dim Data As String

        Try
            Do
                If UserSocket Is Nothing Then
                    Return Nothing
                End If

                If UserSocket.Connected = False Then
                    UserSocket.Close()
                    UserSocket = Nothing

                    Return Nothing
                End If

                ReceiveLength = UserSocket.Receive(InternalReceiveBuffer, 0, InternalReceiveBuffer.Length, SocketFlags.None)

                ' A zero-length receive means the peer closed; on the next pass Connected is
                ' False, so Nothing is returned.
                If ReceiveLength = 0 Then
                    UserSocket.Close()
                Else
                    TotalReceiveBufferSize += ReceiveLength
                    Array.Resize(TotalReceiveBuffer, TotalReceiveBufferSize)
                    Array.Copy(InternalReceiveBuffer, 0, TotalReceiveBuffer, TotalReceiveBufferSize - ReceiveLength, ReceiveLength)

                    ' A frame counts as complete only when the chunk just received ends in 0x7F;
                    ' until then chunks keep accumulating.
                    If InternalReceiveBuffer(ReceiveLength - 1) = &H7F Then
                        TotalReceiveBufferSize = 0
                        ReceiveString = Encoding.UTF8.GetString(TotalReceiveBuffer, 0, TotalReceiveBuffer.Length - 1)
                        CommandNumber = Mid(ReceiveString, 1, 2)
                        ' Frame characters 3 to 5 stay clear and the rest is decrypted. In the
                        ' result the echoed sub-command sits at 1-2 and the first decrypted
                        ' character at 4, where callers read the status.
                        Data = Mid(ReceiveString, 3, 3) & DecryptData(Mid(ReceiveString, 6))

                        If CommandNumber <> "MS" Then Continue Do
                        Return Data
                    End If
                End If
            Loop
        Catch ex As Exception
            If UserSocket IsNot Nothing Then UserSocket.Close()
        End Try

        Return ""
    End Function

    ''' <summary>
    ''' Sends sub-command MA with no payload and returns True only if the reply echoes MA with "1"
    ''' at character 4; Nothing, an empty string or any other echo all give False. DisConnect and
    ''' Close follow the same pattern with MB and MC.
    ''' </summary>
    Public Function Connect() As Boolean
        Dim ReceiveData As String

        SocketSendData("MA")
        ReceiveData = SocketReceiveData()

        If ReceiveData Is Nothing Then
            Return False
        ElseIf Mid(ReceiveData, 1, 2) = "MA" Then
            If Mid(ReceiveData, 4, 1) = "1" Then
                Return True
            Else
                Return False
            End If
        End If

        Return False
    End Function

    Public Function DisConnect() As Boolean
        Dim ReceiveData As String

        SocketSendData("MB")
        ReceiveData = SocketReceiveData()

        If ReceiveData Is Nothing Then
            Return False
        ElseIf Mid(ReceiveData, 1, 2) = "MB" Then
            If Mid(ReceiveData, 4, 1) = "1" Then
                Return True
            Else
                Return False
            End If
        End If

        Return False
    End Function

    Public Function Close() As Boolean
        Dim ReceiveData As String

        SocketSendData("MC")
        ReceiveData = SocketReceiveData()

        If ReceiveData Is Nothing Then
            Return False
        ElseIf Mid(ReceiveData, 1, 2) = "MC" Then
            If Mid(ReceiveData, 4, 1) = "1" Then
                Return True
            Else
                Return False
            End If
        End If

        Return False
    End Function

    Public Function Execute(SqlString As String) As Boolean
        Dim ReceiveData As String

        SocketSendData("MD" & SqlString)
        ReceiveData = SocketReceiveData()

        If ReceiveData Is Nothing Then
            Return False
        ElseIf Mid(ReceiveData, 1, 2) = "MD" Then
            If Mid(ReceiveData, 4, 1) = "1" Then
                Return True
            Else
                Return False
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' On success, characters 5-7 of the reply hold the column count and the cells follow from
    ''' character 8, separated by Chr(4). The cursor is reset so the first ReadNext selects row 1.
    ''' </summary>
    Public Function ExecuteRead(SqlString As String) As Boolean
        Dim ReceiveData As String

        SocketSendData("ME" & SqlString)
        ReceiveData = SocketReceiveData()

        If ReceiveData Is Nothing Then
            Return False
        ElseIf Mid(ReceiveData, 1, 2) = "ME" Then
            If Mid(ReceiveData, 4, 1) = "1" Then
                xAddrR = 0
                xField = Val(Mid(ReceiveData, 5, 3))
                xBuffer = Split(Mid(ReceiveData, 8), Chr(4))
                Return True
            Else
                Return False
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Returns -1 when the connection is gone, 0 for an empty or mismatched reply, and otherwise
    ''' the number from character 4 on.
    ''' </summary>
    Public Function ExecuteCount(SqlString As String) As Integer
        Dim ReceiveData As String

        SocketSendData("MF" & SqlString)
        ReceiveData = SocketReceiveData()

        If ReceiveData Is Nothing Then
            Return -1
        ElseIf Mid(ReceiveData, 1, 2) = "MF" Then
            Return CInt(Mid(ReceiveData, 4))
        End If

        Return 0
    End Function

    ''' <summary>
    ''' With xField 3 and xAddrR 2, the index is (2-1)*3+FieldNumber, so columns 0..2 map to cells
    ''' 3..5. Before the first ReadNext every index is negative, so the exception path returns an
    ''' empty string.
    ''' </summary>
    Public Function Read(FieldNumber As Integer) As String
        Dim BufferNumber As Integer

        Try
            If FieldNumber > xField - 1 Then Return ""
            BufferNumber = (xAddrR - 1) * xField + FieldNumber
            Return xBuffer(BufferNumber)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Example with xField 3 and 7 cells: row 1 (6 &gt;= 3) and row 2 (6 &gt;= 6) give True, row 3
    ''' (6 &gt;= 9) gives False. Before any ExecuteRead, xBuffer is Nothing and the exception yields
    ''' False.
    ''' </summary>
    Public Function ReadNext() As Boolean
        Try
            xAddrR += 1
            If xBuffer.Length - 1 >= xAddrR * xField Then Return True
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
