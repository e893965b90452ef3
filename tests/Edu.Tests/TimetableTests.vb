Imports DevExpress.WindowsMailClient.Win
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Forms

Public Class TimetableTests
    <Fact>
    Public Sub Probe()
        EduEnv.Init(3, 1)
        Dim bt As New DataTable()
        For Each c In {"요일", "교시", "과목명"} : bt.Columns.Add(c) : Next
        Dim pat = {"국어", "수학", "사회", "과학", "체육"}
        For Each d In {"월", "화", "수", "목", "금"}
            For p = 1 To 5 : bt.Rows.Add(d, p, pat(p - 1)) : Next
        Next
        EasyEduDb.Save기본시간표(3, 1, "1학기", AppSettings.gYear, bt)
        EasyEduDb.Save기본시간표(3, 1, "2학기", AppSettings.gYear, bt)
        Dim f As New YearTimetableForm()
        f.Show()
        Application.DoEvents()
        Dim sb As New System.Text.StringBuilder()
        Dim s = f.fpHoursSummary.ActiveSheet
        For r = 0 To s.RowCount - 1
            For c = 0 To s.ColumnCount - 1 : sb.Append(s.Cells(r, c).Text & "|") : Next
            sb.AppendLine()
        Next
        GetType(YearTimetableForm).GetMethod("UpdateHoursSummary", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {True})
        sb.AppendLine("---")
        For r = 0 To s.RowCount - 1
            For c = 0 To s.ColumnCount - 1 : sb.Append(s.Cells(r, c).Text & "|") : Next
            sb.AppendLine()
        Next
        Dim h1 As Dictionary(Of String, Integer) = Nothing, h2 As Dictionary(Of String, Integer) = Nothing
        Dim args As Object() = {Nothing, Nothing}
        GetType(YearTimetableForm).GetMethod("CalcSubjectHoursBySemester", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, args)
        h1 = args(0)
        sb.AppendLine(String.Join(",", h1.Select(Function(kv) kv.Key & "=" & kv.Value)))
        IO.File.WriteAllText("/tmp/h77/probe.txt", sb.ToString())
        f.Close()
    End Sub
End Class
