Imports Microsoft.Win32
Imports DevExpress.WindowsMailClient.Win.Data

''' <summary>Small pieces several test classes use: a table from text rows, a closer for the program's modal
''' message boxes, a registry value changed for the length of a test, and a table renamed for a while.</summary>
Friend Module TestKit
    ''' <summary>A table with the given comma-separated text columns and rows.</summary>
    Friend Function Table(cols As String, ParamArray rows As String()()) As DataTable
        Dim dt As New DataTable()
        For Each c In cols.Split(","c) : dt.Columns.Add(c) : Next
        For Each r In rows : dt.Rows.Add(r) : Next
        Return dt
    End Function

    ''' <summary>Closes the program's modal message boxes (the licence notice among them) while a test waits on them,
    ''' or with 엔터 answers them with Enter (the default button, 예 of a question); dispose it to stop.</summary>
    Friend Function 대화닫기(Optional 엔터 As Boolean = False) As Timer
        Dim t As New Timer With {.Interval = 150}
        Dim 누르기 = GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        AddHandler t.Tick, Sub()
                               For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                                   If 엔터 Then 누르기.Invoke(f, {New KeyEventArgs(Keys.Enter)}) Else f.Close()
                               Next
                           End Sub
        t.Start()
        Return t
    End Function

    ''' <summary>Runs body with HKCU\key's value name set to value (left as it is when value is Nothing), then puts
    ''' the old value back.</summary>
    Friend Sub 레지스트리잠시(key As String, name As String, value As Object, body As Action)
        Dim old As Object
        Using k = Registry.CurrentUser.CreateSubKey(key)
            old = k.GetValue(name)
            If value IsNot Nothing Then k.SetValue(name, value)
        End Using
        Try
            body()
        Finally
            Using k = Registry.CurrentUser.CreateSubKey(key)
                If old Is Nothing Then k.DeleteValue(name, False) Else k.SetValue(name, old)
            End Using
        End Try
    End Sub

    ''' <summary>Renames a table of the program's database, so that its reads or writes fail until it is renamed back.</summary>
    Friend Sub 표이름(a As String, b As String)
        Using cn = EasyEduDb.GetConnection(), cmd = cn.CreateCommand()
            cmd.CommandText = "ALTER TABLE " & a & " RENAME TO " & b : cmd.ExecuteNonQuery()
        End Using
    End Sub
End Module
