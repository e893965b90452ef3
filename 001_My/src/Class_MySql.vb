Imports MySql.Data.MySqlClient
Imports MySql.Data.Types

Public Class Class_MySql
    Public Connection As MySqlConnection
    Public Command As MySqlCommand
    Public Reader As MySqlDataReader

    ''' <summary>
    ''' Opens a connection from the MySqlConnect string and creates the one command all other
    ''' methods reuse. Errors in Connect, Execute and ExecuteCount appear in a message box before
    ''' the default is returned, while the reading methods fail silently.
    ''' </summary>
    Public Function Connect() As Boolean
        Try
            Connection = New MySqlConnection(MySqlConnect)
            Connection.Open()
            Command = Connection.CreateCommand()
            Return True
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return False
        End Try
    End Function

    Public Function [Exit]() As Boolean
        Try
            Command.Dispose()

            Connection.Close()
            Connection.Dispose()

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function Execute(ByVal Sql As String) As Boolean
        Try
            Command.CommandText = Sql
            Command.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A MySQL connection allows one open reader at a time, so the previous Reader must be closed
    ''' through Close before this runs again.
    ''' </summary>
    Public Function ExecuteRead(ByVal Sql As String) As Boolean
        Try
            Command.CommandText = Sql
            Reader = Command.ExecuteReader()
            Return True
        Catch
            Return False
        End Try
    End Function

    Public Function ExecuteCount(ByVal Sql As String) As Integer
        Try
            Command.CommandText = Sql
            ' ExecuteScalar's object is converted to Integer implicitly; no result row gives 0,
            ' and a DBNull value fails the conversion, which shows a message box and also returns
            ' 0.
            Return Command.ExecuteScalar()
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return 0
        End Try
    End Function

    Public Function Read(ByVal Field As Integer) As String
        Try
            Return Reader.GetValue(Field).ToString
        Catch
            Return String.Empty
        End Try
    End Function

    Public Function ReadNext() As Boolean
        Try
            Return Reader.Read()
        Catch
            Return False
        End Try
    End Function

    Public Function FieldCount() As Integer
        Try
            Return Reader.FieldCount()
        Catch
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Only the reader is closed, so the connection remains usable until Exit.
    ''' </summary>
    Public Function Close() As Boolean
        Try
            If Reader IsNot Nothing Then Reader.Close()
            Return True
        Catch
            Return False
        End Try
    End Function

End Class
