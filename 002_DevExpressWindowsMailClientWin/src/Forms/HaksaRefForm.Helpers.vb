' Holds helper code for a form that shows statistics, runs a wizard, edits dates in two spread
' grids and manages discretionary closures. Small private wrappers route to the form's stat,
' search, auto-draft and closure routines. The nested classes carry state for callbacks.
' WizardAutoRunState advances the wizard on each timer tick until a stop condition holds.
' SheetContext writes rows at a moving row cursor. The two date-edit contexts write a chosen date
' back into a grid and then invoke that grid's change handler.
Imports System.Threading
Imports System.Security.Cryptography
Imports System.Globalization
Imports System.Data.SQLite
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Web
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Web.WebView2.WinForms
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraRichEdit.API.Native
Imports DevExpress.XtraRichEdit.Layout
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraScheduler
Imports DevExpress.XtraScheduler.Drawing
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Net.Http
Imports Microsoft.AspNetCore.SignalR.Client
Imports System.Text.Json

Namespace Forms
Partial Public Class HaksaRefForm
    Inherits EduXtraForm


    Private Sub CloseForm()
        Me.Close()
    End Sub

    ''' <summary>
    ''' When statMode is on, the statistics are recomputed through RunStat. Otherwise only the stat
    ''' button's caption is refreshed, so the view is left unchanged while the mode is off.
    ''' </summary>
    Private Sub RefreshStatView()
        If statMode Then
            RunStat()
        Else
            UpdateStatButtonText()
        End If

    End Sub


    Private Sub RunStatIfEnabled()
        If statMode Then RunStat()
    End Sub

    Private Sub ApplyStatColumnFit()
        FitStatColumns()
    End Sub


    ''' <summary>
    ''' MatchOwnerBounds runs before the branch, so both paths start from matching bounds.
    ''' Auto-draft calls its click handler with no sender or arguments and then starts Wiz자가진행.
    ''' Otherwise the search handler runs.
    ''' </summary>
    Private Sub StartAutoDraftOrSearch()
        MatchOwnerBounds() ' 무조건 호출
        If _startAutoDraft Then
            OnAutoDraftClick(Nothing, Nothing)
            Wiz자가진행()
        Else
            OnSearchClick(Nothing, Nothing)
        End If

    End Sub

    Private Sub AddDiscretionaryClosure()
        재량휴업추가()
    End Sub

    Private Sub RemoveDiscretionaryClosure()
        재량휴업삭제()
    End Sub

    ''' <summary>
    ''' Groups one shared instance with shared delegate fields. IgnoreDate has an empty body, so a
    ''' delegate bound to it discards the date it receives.
    ''' </summary>
    <Serializable>
    Friend NotInheritable Class CallbackCache
        Public Shared ReadOnly Instance As CallbackCache = New CallbackCache()
        Public Shared DateChangedHandler As Action(Of DateTime)
        Public Shared RowComparer As Comparison(Of Dictionary(Of String, String))
        Public Shared DayKeySelector As Func(Of Tuple(Of Integer, Integer), Integer)
        Public Shared DateLabelSelector As Func(Of DateTime, String)
        Public Shared CountSelector As Func(Of Tuple(Of Integer, Integer), Integer)
        Public Shared ItemDateSelector As Func(Of Tuple(Of DateTime, String, String), DateTime)
        Public Shared ClosureStartSelector As Func(Of Tuple(Of DateTime, String, String), DateTime)
        Public Shared ClosureEndSelector As Func(Of Tuple(Of DateTime, String, String), DateTime)

        Public Sub New()
        End Sub

        Friend Sub IgnoreDate(d As DateTime)
        End Sub
    End Class

    ''' <summary>
    ''' Tracks how many wizard steps the timer has advanced, up to MaxTicks. The copy constructor
    ''' copies the counters and the timer but not OwnerForm, so OwnerForm must be assigned before
    ''' RunWizardStep runs.
    ''' </summary>
    Friend NotInheritable Class WizardAutoRunState
        Public TickCount As Integer
        Public MaxTicks As Integer
        Public WizardTimer As System.Windows.Forms.Timer
        Public OwnerForm As HaksaRefForm

        Public Sub New(other As WizardAutoRunState)
            If other IsNot Nothing Then
                TickCount = other.TickCount
                MaxTicks = other.MaxTicks
                WizardTimer = other.WizardTimer
            End If
        End Sub

        Friend Sub OnTimerTick(sender As Object, e As EventArgs)
            RunWizardStep()
        End Sub

        ''' <summary>
        ''' Each tick is skipped while the form is busy, and it is retried on the next tick. For
        ''' example, with MaxTicks 10, TickCount 3 and wizardStep 2, the step advances, TickCount
        ''' becomes 4 and the wizard's next-click handler runs.
        ''' </summary>
        Friend Sub RunWizardStep()
            If OwnerForm.busy Then Return
            ' The timer stops when TickCount has reached MaxTicks, when wizardStep is 5, or when
            ' wizardStep is 0. Stopping also disposes the timer, so it cannot be restarted.
            If Not (TickCount < MaxTicks AndAlso OwnerForm.wizardStep <> 5) OrElse OwnerForm.wizardStep = 0 Then
                WizardTimer.Stop()
                WizardTimer.Dispose()
                ' This runs only when the environment variable equals "1" and the wizard has
                ' reached step 5. Its exceptions are swallowed, so the timer shutdown still
                ' completes.
                If OwnerForm.wizardStep = 5 AndAlso Environment.GetEnvironmentVariable("EASYEDU_GONGEDITTEST") = "1" Then
                    Try
                        OwnerForm.재량휴업일고치기자가검증()
                    Catch ex As Exception
                    End Try
                End If
                If OwnerForm.wizardStep = 5 AndAlso Environment.GetEnvironmentVariable("EASYEDU_GONGCALCAP") = "1" Then
                    Try
                        ' The loop finds the first curGong entry whose 휴일명 passes IsSchoolClosure.
                        ' Its grid row is f + 1, because the grid is offset by one row from the
                        ' list. The cursor is moved 20,8 pixels into that row's date cell, and the
                        ' calendar opens with a callback that does nothing. Only the first match
                        ' is handled.
                        For f As Integer = 0 To OwnerForm.curGong.Count - 1
                            If HaksaForm.IsSchoolClosure(HaksaRefForm.GetVal(OwnerForm.curGong(f), "휴일명")) Then
                                Dim row As Integer = f + 1
                                Dim rect As Rectangle = OwnerForm.fpGong.GetCellRectangle(0, 0, row, 1)
                                Cursor.Position = OwnerForm.fpGong.PointToScreen(New Point(rect.X + 20, rect.Y + 8))
                                Dim dateText As String = Convert.ToString(OwnerForm.fpGong.ActiveSheet.Cells(row, 1).Value)
                                OwnerForm.Show날짜달력(dateText, Sub(d As DateTime)
                                                                End Sub)
                                Exit For
                            End If
                        Next
                    Catch ex As Exception
                    End Try
                End If
            Else
                TickCount = TickCount + 1
                OwnerForm.OnWizNextClick(Nothing, Nothing)
            End If
        End Sub
    End Class

    Friend NotInheritable Class DayTextFormatter
        Public DayValues As String()

        Public Sub New()
        End Sub

        ''' <summary>
        ''' An index past the end of the array, or a blank entry, yields "-". Otherwise the trimmed
        ''' value gets the 일 suffix, so " 5 " becomes "5일". There is no lower-bound check, so i must
        ''' not be negative.
        ''' </summary>
        Friend Function FormatDay(i As Integer) As String
            If i < DayValues.Length AndAlso DayValues(i).Trim() <> "" Then
                Return DayValues(i).Trim() & "일"
            Else
                Return "-"
            End If
        End Function
    End Class

    ''' <summary>
    ''' RowIndex acts as a write cursor. Each writer advances it past the rows it filled, so calls
    ''' lay out consecutive rows.
    ''' </summary>
    Friend NotInheritable Class SheetContext
        Public Sheet As SheetView
        Public RowIndex As Integer

        Public Sub New(other As SheetContext)
            If other IsNot Nothing Then
                Sheet = other.Sheet
                RowIndex = other.RowIndex
            End If
        End Sub

        ''' <summary>
        ''' The title text goes only in column 0, but the colors span columns 0 to 2 so the header
        ''' reads as one band.
        ''' </summary>
        Friend Sub WriteSectionHeader(title As String)
            Sheet.Cells(RowIndex, 0).Value = "― " & title & " ―"
            For a As Integer = 0 To 2
                Sheet.Cells(RowIndex, a).BackColor = Color.FromArgb(232, 240, 249)
                Sheet.Cells(RowIndex, a).ForeColor = Color.FromArgb(60, 90, 130)
            Next
            Sheet.Cells(RowIndex, 0).Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold)
            Sheet.Cells(RowIndex, 0).HorizontalAlignment = CellHorizontalAlignment.Center
            RowIndex = RowIndex + 1
        End Sub

        ''' <summary>
        ''' A first pass sums Item2 and finds its maximum. The second pass writes one row per tuple:
        ''' the Item1 label, the share of the total rounded to one decimal, and a bar scaled to at
        ''' most 22 blocks. For example, (3,10) and (4,30) give a total of 40: 25% with CInt(7.33) =
        ''' 7 blocks, and 75% with 22 blocks. The row whose Item1 equals a positive ourV gets a star
        ''' and a highlight. An empty list writes nothing.
        ''' </summary>
        Friend Sub WriteSummaryRows(lst As List(Of Tuple(Of Integer, Integer)), ourV As Integer)
            Dim total As Integer = 0
            Dim maxCount As Integer = 0
            For Each item As Tuple(Of Integer, Integer) In lst
                total = total + item.Item2
                maxCount = Math.Max(maxCount, item.Item2)
            Next
            For Each g As Tuple(Of Integer, Integer) In lst
                Dim isOurs As Boolean = ourV > 0 AndAlso g.Item1 = ourV
                Sheet.Cells(RowIndex, 0).Value = If(isOurs, "★ ", "") & CStr(g.Item1) & "일"
                Sheet.Cells(RowIndex, 1).Value = If(total > 0, CStr(Math.Round(g.Item2 / total * 100.0, 1)) & "%", "-")
                Sheet.Cells(RowIndex, 2).Value = New String("█"c, If(maxCount > 0, CInt(g.Item2 / maxCount * 22.0), 0))
                For i As Integer = 0 To 2
                    Sheet.Cells(RowIndex, i).HorizontalAlignment = If(i = 2, CellHorizontalAlignment.Left, CellHorizontalAlignment.Center)
                Next
                Sheet.Cells(RowIndex, 1).Font = New Font("맑은 고딕", 11.5F, FontStyle.Bold)
                Sheet.Cells(RowIndex, 1).ForeColor = Color.FromArgb(20, 60, 120)
                Sheet.Cells(RowIndex, 2).ForeColor = Color.FromArgb(47, 111, 180)
                If isOurs Then
                    For k As Integer = 0 To 2
                        Sheet.Cells(RowIndex, k).BackColor = Color.FromArgb(255, 249, 196)
                    Next
                    Sheet.Cells(RowIndex, 0).ForeColor = Color.FromArgb(200, 120, 0)
                    Sheet.Cells(RowIndex, 0).Font = New Font("맑은 고딕", 11.5F, FontStyle.Bold)
                End If
                RowIndex = RowIndex + 1
            Next
        End Sub
    End Class

    Friend NotInheritable Class GongDateEditContext
        Public Sheet As SheetView
        Public RowIndex As Integer
        Public Owner As HaksaRefForm

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The date is stored as yyyy-MM-dd in column 1. The change handler is then called directly
        ''' for that cell, so the edit follows the same processing as a grid change.
        ''' </summary>
        Friend Sub SetSelectedDate(d As DateTime)
            Sheet.Cells(RowIndex, 1).Value = d.ToString("yyyy-MM-dd")
            Owner.OnGongChange(Owner.fpGong, New ChangeEventArgs(Nothing, RowIndex, 1))
        End Sub
    End Class

    Friend NotInheritable Class HaksaDateEditContext
        Public Sheet As SheetView
        Public RowIndex As Integer
        Public Owner As HaksaRefForm

        Public Sub New()
        End Sub

        ''' <summary>
        ''' This matches the gong context but targets column 2 of the haksa grid and its handler.
        ''' </summary>
        Friend Sub SetSelectedDate(d As DateTime)
            Sheet.Cells(RowIndex, 2).Value = d.ToString("yyyy-MM-dd")
            Owner.OnHaksaChange(Owner.fpHaksa, New ChangeEventArgs(Nothing, RowIndex, 2))
        End Sub
    End Class

    Friend NotInheritable Class DateListSummarizer
        Public Dates As List(Of DateTime)

        Public Sub New(other As DateListSummarizer)
            If other IsNot Nothing Then Dates = other.Dates
        End Sub

        ''' <summary>
        ''' n is the total day count and may exceed Dates.Count. At most three dates are shown, as
        ''' M/d with DayKor. For example, n = 5 with four dates shows three and appends "외 2일". The
        ''' result is empty when n &lt;= 0 or the list is empty.
        ''' </summary>
        Friend Function BuildSummary(n As Integer) As String
            If n <= 0 OrElse Dates.Count = 0 Then
                Return ""
            Else
                Dim shown As Integer = Math.Min(n, Math.Min(3, Dates.Count))
                Dim labels As IEnumerable(Of String) = Dates.Take(shown).Select(Function(d As DateTime) d.ToString("M/d", CultureInfo.InvariantCulture) & "(" & HaksaRefForm.DayKor(d) & ")")
                Dim result As String = "   →  " & String.Join(" · ", labels)
                If n > shown Then result = result & " 외 " & CStr(n - shown) & "일"
                Return result
            End If
        End Function
    End Class

    ''' <summary>
    ''' VB lays out structure fields in declaration order by default, so the Left, Top, Right,
    ''' Bottom order must be kept.
    ''' </summary>
    Private Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

End Class
End Namespace
