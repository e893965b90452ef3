Option Explicit On

Imports Microsoft.Win32

Module Module_Reg

#Region "레지스트리 읽기"

    ''' <summary>
    ''' Opens or creates Key under HKEY_CURRENT_USER; when Name is missing, Value is written and
    ''' returned, so the first read seeds the default, and any exception also returns Value.
    ''' </summary>
    Public Function ReadData(ByVal Key As String, ByVal Name As String, ByVal Value As Object) As Object
        Try
            Using SubKey As RegistryKey = Registry.CurrentUser.CreateSubKey(Key)
                Dim Data As Object = SubKey.GetValue(Name)
                If Data Is Nothing Then
                    SubKey.SetValue(Name, Value)
                    Return Value
                Else
                    Registry.CurrentUser.Close()
                    Return Data
                End If
            End Using
        Catch
            Return Value
        End Try
    End Function

#End Region

#Region "레지스트리 쓰기"

    ''' <summary>
    ''' SetValue picks the registry kind from the object, so Integer values are stored as DWORD and
    ''' Boolean values as the text "True" or "False"; returns False on any exception.
    ''' </summary>
    Public Function WriteData(ByVal Key As String, ByVal Name As String, ByVal Value As Object) As Boolean
        Try
            Using SubKey As RegistryKey = Registry.CurrentUser.CreateSubKey(Key)
                SubKey.SetValue(Name, Value)
            End Using
            Registry.CurrentUser.Close()
            Return True
        Catch
            Return False
        End Try
    End Function

#End Region

#Region "레지스트리 삭제"
    ''' <summary>
    ''' A missing key gives a Nothing SubKey, and a missing value makes DeleteValue throw; both
    ''' cases end in the Catch and return False.
    ''' </summary>
    Public Function DeleteData(ByVal Key As String, ByVal Name As String) As Boolean
        Try
            Using SubKey As RegistryKey = Registry.CurrentUser.OpenSubKey(Key, True)
                SubKey.DeleteValue(Name)
            End Using
            Registry.CurrentUser.Close()
            Return True
        Catch
            Return False
        End Try
    End Function
#End Region

End Module
