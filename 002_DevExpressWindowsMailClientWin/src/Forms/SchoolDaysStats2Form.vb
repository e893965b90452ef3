' Shows two semester calendar spreadsheets side by side with their day counts and keeps their
' column widths proportional whenever the form is shown or a calendar is resized. The
' four-argument constructor copies both calendars from source spreads through a memory stream. The
' parameterless constructor reloads only the first calendar from a saved file, and closing the
' form writes the first calendar back to that file. Every failure is silently swallowed.
Imports System.IO
Imports FarPoint.Win.Spread

Namespace Forms
Public Partial Class SchoolDaysStats2Form
    Inherits EduXtraForm
    Private ReadOnly savePath As String = Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "수업일수통계.ss9")

    Public Sub New(srcCal1 As FpSpread, srcCal2 As FpSpread, days1 As Integer, days2 As Integer)
        InitializeComponent()

        lbl1.Text = "1학기 " & days1 & "일"
        lbl2.Text = "2학기 " & days2 & "일"

        CopySpread(srcCal1, fpSem1)
        CopySpread(srcCal2, fpSem2)

    End Sub
    Private Sub OnFormShown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Try
            ' Splits the width evenly between the calendars, but never below 100 pixels.
            splitContainer.SplitterDistance = Math.Max(100, splitContainer.ClientSize.Width \ 2)
            AutoFitCalendarColumns(fpSem1)
            AutoFitCalendarColumns(fpSem2)
        Catch
        End Try
    End Sub

    ' 달력 resize 이벤트
    Private Sub OnCalendarResize(sender As Object, e As EventArgs) Handles fpSem1.Resize, fpSem2.Resize
        AutoFitCalendarColumns(CType(sender, FpSpread))
    End Sub

    ' 달력 컬럼 비율 조절
    Private Sub AutoFitCalendarColumns(fp As FpSpread)
        Try
            If fp.Sheets.Count = 0 Then Return
            Dim sv As SheetView = fp.ActiveSheet
            ' Columns 0 through 9 are all sized below, so fewer than ten columns are left
            ' untouched.
            If sv.ColumnCount < 10 Then Return

            ' Example: a width of 1002 gives total 1000, so the columns get 60, 40, 190 and six of
            ' 90. That consumes 830 and leaves 170 for column 9.
            Dim total As Integer = fp.Width - 2
            If total < 100 Then Return

            sv.Columns(0).Width = CInt(total * 0.06)
            sv.Columns(1).Width = CInt(total * 0.04)
            sv.Columns(2).Width = CInt(total * 0.19)
            sv.Columns(3).Width = CInt(total * 0.09)
            sv.Columns(4).Width = CInt(total * 0.09)
            sv.Columns(5).Width = CInt(total * 0.09)
            sv.Columns(6).Width = CInt(total * 0.09)
            sv.Columns(7).Width = CInt(total * 0.09)
            sv.Columns(8).Width = CInt(total * 0.09)

            Dim consumed As Integer = 0
            For i = 0 To 8
                consumed += sv.Columns(i).Width
            Next
            ' The last column takes the rounding remainder, with a floor of 40 pixels.
            sv.Columns(9).Width = Math.Max(total - consumed, 40)

            sv.DefaultStyle.HorizontalAlignment = CellHorizontalAlignment.Center
            sv.DefaultStyle.VerticalAlignment = CellVerticalAlignment.Center
        Catch
        End Try
    End Sub

    ' 닫기 버튼
    Private Sub OnCloseClick(sender As Object, e As EventArgs) Handles btnClose.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub
    Public Sub New()
        InitializeComponent()

        ' A missing or unreadable file leaves the first calendar as designed.
        If File.Exists(savePath) Then
            Try
                fpSem1.Open(savePath)
            Catch
            End Try
        End If
    End Sub

    Private Sub CopySpread(src As FpSpread, dest As FpSpread)
        Try
            Using ms As New MemoryStream()
                src.Save(ms, False)
                ' Rewinding is needed so that Open reads from the start of what was just written.
                ms.Position = 0
                dest.Open(ms)
            End Using
        Catch
        End Try
    End Sub

    Private Sub SchoolDaysStats2Form_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' This has no effect if the folder already exists.
            Directory.CreateDirectory(Path.GetDirectoryName(savePath))
            fpSem1.Save(savePath, False)
        Catch
        End Try
    End Sub
End Class
End Namespace
