' Event handlers for the weekly form. They move between weeks, reset the grade/class button
' highlights and reload on refresh, and open the yearly timetable on the current week. They also
' drive the hover colours of the web button and route clicks in certain grid columns to the edit
' action. On closing, the form saves its bounds and detaches its curriculum-change handler.
Imports System.Runtime.CompilerServices
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Text.Json
Imports DevExpress.XtraBars
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraScheduler
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly
Imports DevExpress.WindowsMailClient.Win.Modules.Annual

Namespace Forms
Partial Public Class WeeklyJeondamForm
    Inherits EduXtraForm

    ' 학년/반 버튼 관리

    ' 컨텍스트 메뉴 하이라이트 색상용 변수

#Region "이벤트 핸들러"

    Private Sub OnPrevWeekClick(sender As Object, e As EventArgs)
        ' Steps one week back; the next-week handler passes 1 instead.
        NavigateWeek(-1)
    End Sub

    Private Sub OnNextWeekClick(sender As Object, e As EventArgs)
        NavigateWeek(1)
    End Sub

    Private Sub OnRefreshClick(sender As Object, e As EventArgs)
        ' Zero clears the highlight, and every grade/class button gets its default white look
        ' back.
        highlightGrade = 0
        highlightBan = 0
        For Each gcBtn In gradeClassButtons
            gcBtn.BackColor = Color.White
            gcBtn.ForeColor = Color.FromArgb(60, 60, 70)
            gcBtn.FlatAppearance.BorderColor = Color.FromArgb(180, 180, 190)
            gcBtn.FlatAppearance.BorderSize = 1
        Next
        LoadWeekRangesFromDb()
        ' Week ranges are reloaded before clamping, so a current week of 18 against a new maximum
        ' of 16 becomes 16 before LoadWeekData runs.
        If currentWeek > maxWeek Then currentWeek = maxWeek
        LoadWeekData()
    End Sub

    Private Sub OnCloseClick(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    Private Sub OnYearTimetableClick(sender As Object, e As EventArgs)
        ' Opened modelessly, starting on this form's week and hakki.
        Dim f As New JeondamYearTimetableForm()
        f.InitialWeek = currentWeek
        f.InitialHakki = hakki
        f.Show()
    End Sub

    Private Sub OnWebCircleEnter(sender As Object, e As EventArgs)
        ' Hover colours; the leave handler restores them.
        btnWebCircle.BackColor = Color.FromArgb(0, 150, 95)
        btnWebCircle.ForeColor = Color.White
    End Sub

    Private Sub OnWebCircleLeave(sender As Object, e As EventArgs)
        btnWebCircle.BackColor = Color.White
        btnWebCircle.ForeColor = Color.FromArgb(0, 130, 80)
    End Sub

    Private Sub OnGridCellClick(sender As Object, e As FarPoint.Win.Spread.CellClickEventArgs)
        ' 3행(Row 0=기간, 1=그룹, 2=컬럼헤더) 이상에서만 처리
        If e.Row < 2 Then Return
        ' Only columns 5, 6 and 7 open the edit action, with no sender.
        If e.Column = 6 OrElse e.Column = 7 OrElse e.Column = 5 Then
            OnContextEduEdit(Nothing, EventArgs.Empty)
        End If
    End Sub

    Private Sub OnFormClosingSave(sender As Object, e As FormClosingEventArgs)
        ' Any failure while saving bounds is swallowed, so it cannot block closing.
        Try
            SaveFormBounds()
        Catch
        End Try
    End Sub

    Private Sub OnGridResize(sender As Object, e As EventArgs)
        FitGridWidth()
    End Sub

    Private Sub OnFormClosedUnsubscribe(sender As Object, e As FormClosedEventArgs)
        Try
            ' A Shared event keeps a delegate to this instance, so removing it stops callbacks
            ' into the closed form.
            RemoveHandler DevExpress.WindowsMailClient.Win.Data.EasyEduDb.교육과정Changed, AddressOf OnCurriculumChanged
        Catch
        End Try
    End Sub

    Private Sub Dismiss()
        Me.Close()
    End Sub

#End Region

End Class
End Namespace
