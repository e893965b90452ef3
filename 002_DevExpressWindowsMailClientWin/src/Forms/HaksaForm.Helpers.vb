' Nested helper classes of HaksaForm hold state for calendar labels, a background sample upload,
' holiday collection, period date checks and loading a web draft. SampleUploadContext runs two web
' saves and puts each outcome or exception message into an UploadResult. It then hands display
' back to the owning form through BeginInvoke. The copy constructors take field values from an
' earlier instance, and list fields share the same references.
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
Partial Public Class HaksaForm
    Inherits EduXtraForm

    Partial Friend NotInheritable Class CalendarState
        Public IsLoaded As Boolean
        Public Labels As Generic.Dictionary(Of Integer, String)
        Public SelectedRows As Generic.List(Of Integer)
        Public FilterText As String
        Public SortKey As String
        Public Title As String

        ''' <summary>
        ''' A label is written only while IsLoaded is set, and the flag is cleared afterward, so a
        ''' repeat call does nothing until it is set again. The key is the selection count: with 3
        ''' selected rows and FilterText "a", SortKey "b", Title "c", entry 3 becomes "a   b ~ c",
        ''' replacing any earlier entry 3.
        ''' </summary>
        Friend Sub FlushLabel()
            If Not IsLoaded Then Return
            Labels(SelectedRows.Count) = FilterText & "   " & SortKey & " ~ " & Title
            IsLoaded = False
        End Sub
    End Class

    Friend NotInheritable Class SampleUploadContext
        Public _uploadKey As String
        Public _scheduleRows As Generic.List(Of Generic.Dictionary(Of String, String))
        Public _scheduleCategory As String
        Public _holidayRows As Generic.List(Of Generic.Dictionary(Of String, String))
        Public OwnerForm As HaksaForm

        ''' <summary>
        ''' OwnerForm is not copied here, so it must be assigned before UploadSamples runs.
        ''' </summary>
        Public Sub New(other As SampleUploadContext)
            If other IsNot Nothing Then
                _uploadKey = other._uploadKey
                _scheduleRows = other._scheduleRows
                _scheduleCategory = other._scheduleCategory
                _holidayRows = other._holidayRows
            End If
        End Sub

        ''' <summary>
        ''' Each save has its own Try, so a failed schedule upload still lets the holiday upload
        ''' run; an exception's message becomes that part's result text.
        ''' </summary>
        Friend Sub UploadSamples()
            Dim result As UploadResult = Nothing
            result = New UploadResult(result)
            result.Context = Me
            result._scheduleResult = ""
            result._holidayResult = ""
            Try
                result._scheduleResult = EasyEduWebApi.Save학사일정샘플ToWeb(_uploadKey, _scheduleRows, _scheduleCategory)
            Catch ex As Exception
                result._scheduleResult = ex.Message
            End Try
            Try
                result._holidayResult = EasyEduWebApi.Save공휴일샘플ToWeb(_uploadKey, _holidayRows)
            Catch ex As Exception
                result._holidayResult = ex.Message
            End Try
            Try
                ' BeginInvoke queues ShowResultOnForm on the form's UI thread; display is skipped
                ' when the form has no handle or is disposed, and exceptions from the call are
                ' ignored.
                If OwnerForm.IsHandleCreated AndAlso Not OwnerForm.IsDisposed Then OwnerForm.BeginInvoke(New UiCallback(AddressOf result.ShowResultOnForm))
            Catch ex As Exception
            End Try
        End Sub
    End Class

    Friend NotInheritable Class UploadResult
        Public _scheduleResult As String
        Public _holidayResult As String
        Public Context As SampleUploadContext

        Public Sub New(other As UploadResult)
            If other IsNot Nothing Then
                _scheduleResult = other._scheduleResult
                _holidayResult = other._holidayResult
            End If
        End Sub

        ''' <summary>
        ''' Runs on the UI thread when queued by UploadSamples and passes both result strings to the
        ''' form.
        ''' </summary>
        Friend Sub ShowResultOnForm()
            Context.OwnerForm.ShowSampleUploadResult(_scheduleResult, _holidayResult)
        End Sub
    End Class

    Friend NotInheritable Class EventCollector
        Public _holidays As Generic.List(Of Tuple(Of DateTime, String))

        Public Sub New(other As EventCollector)
            If other IsNot Nothing Then _holidays = other._holidays
        End Sub

        ''' <summary>
        ''' Dates not after DateTime.MinValue, such as an unset default, are skipped; _holidays must
        ''' already be assigned.
        ''' </summary>
        Friend Sub AddHoliday(d As DateTime, nm As String)
            If d > DateTime.MinValue Then _holidays.Add(Tuple.Create(Of DateTime, String)(d, nm))
        End Sub
    End Class

    Friend NotInheritable Class DateRangeFilter
        Public _period As Modules.Haksa.주차
        Public _dateInPeriod As Func(Of DateTime, Boolean)
        Public _tripleInPeriod As Func(Of Tuple(Of DateTime, String, Integer), Boolean)
        Public _pairInPeriod As Func(Of Tuple(Of DateTime, String), Boolean)

        Public Sub New(other As DateRangeFilter)
            If other IsNot Nothing Then _period = other._period
        End Sub

        ''' <summary>
        ''' The bounds are inclusive, so a date equal to _period.시작 or _period.종료 counts as inside;
        ''' the next two methods apply the same test to the first item of a triple or pair.
        ''' </summary>
        Friend Function IsDateInPeriod(k As DateTime) As Boolean
            Return k >= _period.시작 AndAlso k <= _period.종료
        End Function

        Friend Function IsTripleInPeriod(x As Tuple(Of DateTime, String, Integer)) As Boolean
            Return x.Item1 >= _period.시작 AndAlso x.Item1 <= _period.종료
        End Function

        Friend Function IsPairInPeriod(x As Tuple(Of DateTime, String)) As Boolean
            Return x.Item1 >= _period.시작 AndAlso x.Item1 <= _period.종료
        End Function
    End Class

    Friend NotInheritable Class ShownActionState
        Public _draftId As String
        Public _ownerForm As HaksaForm

        ''' <summary>
        ''' Exceptions from WebDraft가져오기 are caught and ignored, so the caller is not told of a
        ''' failure.
        ''' </summary>
        Friend Sub LoadWebDraft()
            Try
                _ownerForm.WebDraft가져오기(_draftId, True)
            Catch ex As Exception
            End Try
        End Sub
    End Class
End Class
End Namespace
