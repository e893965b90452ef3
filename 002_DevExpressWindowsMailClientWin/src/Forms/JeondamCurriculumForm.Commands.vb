' Command entry points for the curriculum form. Each parameterless method forwards to an event
' handler or helper declared elsewhere in the form, passing Nothing or empty event arguments where
' a handler signature needs them. The three picker commands take a snapshot before opening a
' dialog on the active sheet. They set isDirty only when the dialog returns True. A nested class
' holds shared delegate slots for formatting, matching and building controls.
Imports System.ComponentModel
Imports System.Text.Json
Imports DevExpress.XtraEditors
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraRichEdit.API.Native
Imports DevExpress.XtraScheduler
Imports DevExpress.Drawing
Imports DevExpress.Utils.Menu
Imports DevExpress.Utils
Imports DevExpress.Data.Filtering
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model

Imports Microsoft.Web.WebView2.WinForms
Imports Microsoft.Web.WebView2.Core
Imports Connector3
Imports DevExpress.WindowsMailClient.Win.Modules

Namespace Forms
    Partial Public Class JeondamCurriculumForm
        Inherits EduXtraForm

        ''' <summary>
        ''' Has an event-handler signature so it can be wired to a control; sender and e are
        ''' ignored.
        ''' </summary>
        Private Sub OnScrollToFirstUnit(sender As Object, e As EventArgs)
            ScrollToFirstUnit()
        End Sub

        Private Sub ScrollToFirstUnit()
            ScrollToUnit(0)
        End Sub

        Private Sub PickPyeongseong()
            ' The snapshot is recorded before the picker can edit the sheet. Because isDirty is
            ' set only on a True result, a cancelled dialog leaves the flag as it was.
            TakeSnapshot()
            If CurriculumPickers.ShowPyeongseongPicker(Me, fpSpread.ActiveSheet, currentSubjectName, thak, hakki) Then isDirty = True
        End Sub

        Private Sub PickKanDict()
            TakeSnapshot()
            If CurriculumPickers.ShowKanDictPicker(Me, fpSpread.ActiveSheet, currentSubjectName, thak) Then isDirty = True
        End Sub

        Private Sub PickCurriGenerator()
            TakeSnapshot()
            ' Unlike the other two pickers, this one also receives the spread control itself and
            ' currentSubject.
            If CurriculumPickers.ShowCurriGenerator(Me, fpSpread.ActiveSheet, fpSpread, currentSubject, currentSubjectName, thak, hakki) Then isDirty = True
        End Sub

        Private Sub InsertRowCommand()
            OnInsertRow(Nothing, EventArgs.Empty)
        End Sub

        Private Sub DeleteRowCommand()
            OnDeleteRow(Nothing, EventArgs.Empty)
        End Sub

        Private Sub MoveRowUp()
            ' An offset of -1 moves the active row one position up; MoveRowDown passes +1.
            MoveActiveRow(-1)
        End Sub

        Private Sub MoveRowDown()
            MoveActiveRow(1)
        End Sub

        Private Sub UndoBackCommand()
            UndoBack()
        End Sub

        Private Sub UndoForwardCommand()
            UndoForward()
        End Sub

        Private Sub ShowRestorePopupCommand()
            ShowRestorePopup()
        End Sub

        Private Sub SaveCommand()
            ' Passes Nothing for both sender and event args.
            OnSave(Nothing, Nothing)
        End Sub

        Private Sub ShowOriginalPickerCommand()
            ShowOriginalPicker()
        End Sub

        <Serializable>
        Partial Friend NotInheritable Class DelegateCache
            ''' <summary>
            ''' Created once when the class is first used. The Shared delegate fields below stay
            ''' Nothing until something assigns them.
            ''' </summary>
            Public Shared ReadOnly Instance As DelegateCache = New DelegateCache()
            Public Shared DictionaryFormatter As Func(Of Dictionary(Of String, String), String)
            Public Shared DateFormatter As Func(Of DateTime, String)
            Public Shared IntArrayFormatter As Func(Of Integer(), String)
            Public Shared TupleLabelFormatter As Func(Of Tuple(Of DateTime, Integer), String)
            Public Shared TupleTextFormatter As Func(Of Tuple(Of DateTime, Integer), String)
            Public Shared StringMatcher As Func(Of String, Boolean)
            Public Shared ButtonFactory As Func(Of String, Integer, Integer, System.Drawing.Color, System.Windows.Forms.Button)
            Public Shared StringValidator As Func(Of String, Boolean)
            Public Shared FormFactory As Func(Of System.Windows.Forms.Form)
            Public Shared FormProvider As Func(Of System.Windows.Forms.Form)
            Public Shared TupleDateSelector As Func(Of Tuple(Of DateTime, Integer), DateTime)
            Public Shared TupleIntSelector As Func(Of Tuple(Of DateTime, Integer), Integer)
            Public Shared TupleDateProjector As Func(Of Tuple(Of DateTime, Integer), DateTime)

            ''' <summary>
            ''' Returns the Code of the given Assign; a Nothing argument raises a
            ''' NullReferenceException.
            ''' </summary>
            Private Function GetAssignCode(a As JeondamCurriculumForm.Assign) As String
                Return a.Code
            End Function
        End Class
    End Class
End Namespace
