' Scrolls the grade grid's active sheet to the first row whose date, and period when one is set,
' match the locator's Date and Period, then makes that row's column 3 cell active; any failure is
' silently ignored.
Imports System.Data.SQLite
Imports FarPoint.Win.Spread
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraEditors

Namespace Forms
Partial Public Class HangsaGradeForm
    Inherits EduXtraForm

    Partial Friend NotInheritable Class DatePeriodLocator

        Friend Sub SelectMatchingRow()
            Try
                If GradeForm.Grid.Sheets.Count = 0 Then Exit Sub
                Dim S As SheetView = GradeForm.Grid.ActiveSheet
                Dim targetDate As DateTime
                ' An unparseable Date leaves the selection unchanged.
                If Not DateTime.TryParse([Date], targetDate) Then Exit Sub
                Dim targetDateStr As String = targetDate.ToString("yyyy.MM.dd")

                ' Row 0 is skipped, and the first matching row wins.
                For r As Integer = 1 To S.RowCount - 1
                    Dim dateText As String = GradeForm.SafeGetText(S, r, 1).Trim().Replace("-", ".")
                    If dateText = "" Then Continue For
                    Dim rowDate As DateTime
                    ' Both dash and dot separators compare equal after reformatting both sides to
                    ' yyyy.MM.dd.
                    If Not DateTime.TryParse(dateText.Replace(".", "-"), rowDate) Then Continue For
                    If rowDate.ToString("yyyy.MM.dd") = targetDateStr Then
                        Dim rowPeriod As Integer = 0
                        Int32.TryParse(GradeForm.SafeGetText(S, r, 4).Replace("교시", "").Trim(), rowPeriod)
                        ' A Period of 0, or a zero or unparseable row period, matches anything:
                        ' Period 3 accepts "3교시" or blank but skips "2교시".
                        If Period > 0 AndAlso rowPeriod <> 0 AndAlso rowPeriod <> Period Then Continue For
                        Try
                            S.SetActiveCell(r, 3)
                            GradeForm.Grid.ShowActiveCell(VerticalPosition.Center, HorizontalPosition.Left)
                        Catch
                        End Try
                        Exit For
                    End If
                Next
            Catch
            End Try
        End Sub
    End Class

End Class
End Namespace
