' Stand-in for Connector3, an outside data-access library that can't be had here.
' MariaDB hands on to the MySqlConnector client (MySql.Data fails on MariaDB 10.10+'s collation list): DBConnect is the
' connection string; Connect opens the connection, Close ends the current reader, Exit closes the connection.
' File talks to the file service at IP:Port over HTTP: GET /list?dir=<folder> answers the listing as text,
' GET /down?file=<name>&offset=<bytes> the file's bytes from that offset on.
Imports System.IO
Imports System.Net
Imports MySqlConnector

Namespace Connector3

    Public Class MariaDB
        Private _connection As MySqlConnection
        Private _reader As MySqlDataReader

        Public Property DBConnect As String = ""

        Public Function Connect() As Boolean
            Try
                [Exit]()
                _connection = New MySqlConnection(DBConnect)
                _connection.Open()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Private Function Command(sql As String) As MySqlCommand
            Close()
            If _connection Is Nothing OrElse _connection.State <> Data.ConnectionState.Open Then
                _connection = New MySqlConnection(DBConnect)
                _connection.Open()
            End If
            Return New MySqlCommand(sql, _connection)
        End Function

        Public Function Execute(sql As String) As Boolean
            Try
                Command(sql).ExecuteNonQuery()
                Return True
            Catch ex As MySqlException
                Return False
            End Try
        End Function

        Public Function ExecuteRead(sql As String) As Boolean
            Try
                _reader = Command(sql).ExecuteReader()
                Return True
            Catch ex As MySqlException
                Return False
            End Try
        End Function

        Public Function ExecuteCount(sql As String) As Integer
            Return CInt(Command(sql).ExecuteScalar())
        End Function

        Public Function ReadNext() As Boolean
            Return _reader IsNot Nothing AndAlso _reader.Read()
        End Function

        ' The column's value in the current row; NULL reads as Nothing.
        Public Function Read(index As Integer) As Object
            Dim value = _reader.GetValue(index)
            Return If(TypeOf value Is DBNull, Nothing, value)
        End Function

        Public Sub Close()
            If _reader IsNot Nothing Then _reader.Dispose()
            _reader = Nothing
        End Sub

        Public Sub [Exit]()
            Close()
            If _connection IsNot Nothing Then _connection.Dispose()
            _connection = Nothing
        End Sub
    End Class

    Public Class File
        Public Property IP As String = "127.0.0.1"
        Public Property Port As Integer

        Private Function Address(path As String, query As String) As String
            Return "http://" & IP & ":" & Port & path & "?" & query
        End Function

        Public Function List(folder As String) As String
            Using client As New WebClient With {.Encoding = Text.Encoding.UTF8}
                Return client.DownloadString(Address("/list", "dir=" & Uri.EscapeDataString(folder)))
            End Using
        End Function

        ' Writes the server's file to localPath, from the given byte on; False when the service has no such file.
        Public Function Down(remoteFile As String, localPath As String, offset As Long) As Boolean
            Dim bytes As Byte()
            Try
                Using client As New WebClient
                    bytes = client.DownloadData(Address("/down", "file=" & Uri.EscapeDataString(remoteFile) & "&offset=" & offset))
                End Using
            Catch ex As WebException When ex.Status = WebExceptionStatus.ProtocolError
                Return False
            End Try
            Using stream As New FileStream(localPath, If(offset > 0, FileMode.OpenOrCreate, FileMode.Create))
                stream.Position = offset
                stream.Write(bytes, 0, bytes.Length)
            End Using
            Return True
        End Function
    End Class

End Namespace
