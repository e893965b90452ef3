Option Explicit On

Imports Microsoft.Win32

Module Module_Reg

#Region "레지스트리 읽기"

    Public Function ReadData(ByVal Key As String, ByVal Name As String, ByVal Value As Object) As Object
        Try
            Dim Data As Object = Registry.CurrentUser.CreateSubKey(Key).GetValue(Name)
            If Data Is Nothing Then
                Registry.CurrentUser.CreateSubKey(Key).SetValue(Name, Value)
                Return Value
            Else
                Registry.CurrentUser.Close()
                Return Data
            End If
        Catch
            Return Value
        End Try
    End Function

#End Region

#Region "레지스트리 쓰기"

    Public Function WriteData(ByVal Key As String, ByVal Name As String, ByVal Value As Object) As Boolean
        Try
            Registry.CurrentUser.CreateSubKey(Key).SetValue(Name, Value)
            Registry.CurrentUser.Close()
            Return True
        Catch
            Return False
        End Try
    End Function

#End Region

#Region "레지스트리 삭제"
    Public Function DeleteData(ByVal Key As String, ByVal Name As String) As Boolean
        Try
            Registry.CurrentUser.OpenSubKey(Key, True).DeleteValue(Name)
            Registry.CurrentUser.Close()
            Return True
        Catch
            Return False
        End Try
    End Function
#End Region

End Module
