Imports System.Data.OleDb

Public Class Class_Mdb
    Public Connection As OleDbConnection
    Public Command As OleDbCommand
    Public Reader As OleDbDataReader

    ''' <summary>
    ''' Creates the per-user folder under My Documents if needed and, on first use, copies the
    ''' MyNote.Mdb beside the executable there as MyNote_ plus 内아이디. It then opens that file through
    ''' the Jet OLE DB provider. Every later call reuses the single Command made here, so if Connect
    ''' fails they hit their Catch and return defaults.
    ''' </summary>
    Public Function Connect() As Boolean
        Try
            If My.Computer.FileSystem.DirectoryExists(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\dravazo\학급경영상담") = False Then
                My.Computer.FileSystem.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\dravazo\학급경영상담")
                Application.DoEvents()
            End If
            If My.Computer.FileSystem.FileExists(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\dravazo\학급경영상담\" & ("MyNote_" & 내아이디 & ".Mdb")) = False Then
                My.Computer.FileSystem.CopyFile(Application.StartupPath & "\" & "MyNote" & ".Mdb", My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\dravazo\학급경영상담\" & ("MyNote_" & 내아이디 & ".Mdb"))
                Application.DoEvents()
            End If
            Connection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\dravazo\학급경영상담\" & ("MyNote_" & 내아이디 & ".Mdb"))
            Connection.Open()
            Command = Connection.CreateCommand()
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Closes and disposes the connection after the shared command; a Reader left open is not
    ''' closed here.
    ''' </summary>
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
        Catch
            Return False
        End Try
    End Function

    Public Function ExecuteRead(ByVal Sql As String) As Boolean
        Try
            Command.CommandText = Sql
            Reader = Command.ExecuteReader()
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The object from ExecuteScalar is converted to Integer implicitly, so a failure and a genuine
    ''' count of zero both return 0.
    ''' </summary>
    Public Function ExecuteCount(ByVal Sql As String) As Integer
        Try
            Command.CommandText = Sql
            Return Command.ExecuteScalar()
        Catch
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Field is a zero-based column index into the current row; DBNull and errors both come back as
    ''' an empty string.
    ''' </summary>
    Public Function Read(ByVal Field As Integer) As String
        Try
            Return Reader.GetValue(Field).ToString()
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
    ''' Only the reader is closed; the connection stays open for further commands until Exit.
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
