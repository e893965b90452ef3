Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
    Partial Class SchoolAllTimetableForm
        Inherits EduXtraForm

        Friend WithEvents lblWeek As System.Windows.Forms.Label
        Friend WithEvents WeekComboBox As System.Windows.Forms.ComboBox
        Friend WithEvents btnLoad As System.Windows.Forms.Button
        Friend WithEvents btnPrevWeek As System.Windows.Forms.Button
        Friend WithEvents btnToday As System.Windows.Forms.Button
        Friend WithEvents btnNextWeek As System.Windows.Forms.Button
        Friend WithEvents lblSchool As System.Windows.Forms.Label
        Friend WithEvents gridPanel As System.Windows.Forms.Panel
        Friend WithEvents SpreadGrid As FarPoint.Win.Spread.FpSpread
        Friend WithEvents fp1_Sheet1 As FarPoint.Win.Spread.SheetView
        Friend WithEvents toolbarPanel As System.Windows.Forms.Panel
        Friend WithEvents lblView As System.Windows.Forms.Label
        Friend WithEvents btnViewA As System.Windows.Forms.Button
        Friend WithEvents btnViewB As System.Windows.Forms.Button
        Friend WithEvents btnViewC As System.Windows.Forms.Button
        Friend WithEvents btnSample As System.Windows.Forms.Button
        Friend WithEvents btnHwpAll As System.Windows.Forms.Button
        Friend WithEvents btnHwpEach As System.Windows.Forms.Button
        Friend WithEvents btnClose As System.Windows.Forms.Button
        Friend WithEvents footerPanel As System.Windows.Forms.Panel
        Friend WithEvents lblStatus As System.Windows.Forms.Label
        Friend WithEvents lblCount As System.Windows.Forms.Label

        ''' <summary>
        ''' Holds a period string and two integer-keyed maps of string arrays; Days and Cats start
        ''' as empty dictionaries, so callers can add entries without null checks.
        ''' </summary>
        Private Class WeekData
            Public Period As String = ""
            Public Days As Dictionary(Of Integer, String()) = New Dictionary(Of Integer, String())()
            Public Cats As Dictionary(Of Integer, String()) = New Dictionary(Of Integer, String())()
        End Class

        ''' <summary>
        ''' Carries the request parameters and the owning form; LoadAllData gathers several web
        ''' results into a LoadResult, then queues the form's OnLoaded through BeginInvoke.
        ''' </summary>
        Friend NotInheritable Class AllTimetableLoader
            Public CityCode As String
            Public SchoolName As String
            Public Year As String
            Public Semester As String
            Public Owner As SchoolAllTimetableForm

            ''' <summary>
            ''' Copies the four request fields from source; a null source leaves them Nothing. Owner
            ''' is dereferenced in LoadAllData, so it must be assigned before that call.
            ''' </summary>
            Public Sub New(source As AllTimetableLoader)
                If source IsNot Nothing Then
                    CityCode = source.CityCode
                    SchoolName = source.SchoolName
                    Year = source.Year
                    Semester = source.Semester
                End If
            End Sub

            ''' <summary>
            ''' Each fetch sits in its own Try so one failure does not stop the later steps; only an
            ''' exception from the first block is recorded in ErrorMessage, and the rest are
            ''' ignored.
            ''' </summary>
            Friend Sub LoadAllData()
                Dim result As New LoadResult(Nothing)
                result.Loader = Me
                result.AnnualTimetable = Nothing
                result.DedicatedAnnual = Nothing
                result.ErrorMessage = ""
                Try
                    ' Semester rows come first; rows fetched with "연간" are merged in afterwards
                    ' only for grade-class pairs not already present, so semester rows take
                    ' precedence.
                    result.AnnualTimetable = EasyEduWebApi.Load연간시간표BySemFromWeb(CityCode, SchoolName, Year, Semester)
                    Dim annualRows As List(Of Dictionary(Of String, String)) = EasyEduWebApi.Load연간시간표BySemFromWeb(CityCode, SchoolName, Year, "연간")
                    If annualRows IsNot Nothing AndAlso annualRows.Count > 0 Then
                        If result.AnnualTimetable Is Nothing Then result.AnnualTimetable = New List(Of Dictionary(Of String, String))()
                        ' The key is grade & "-" & classNo, e.g. "3" and "2" give "3-2"; a row
                        ' lacking both keys yields "-" because TryGetValue leaves the variables
                        ' Nothing, so all such rows share one key.
                        Dim existingKeys As New HashSet(Of String)()
                        For Each row As Dictionary(Of String, String) In result.AnnualTimetable
                            Dim grade As String = ""
                            Dim classNo As String = ""
                            row.TryGetValue("학년", grade)
                            row.TryGetValue("반", classNo)
                            existingKeys.Add(grade & "-" & classNo)
                        Next
                        ' Rows from annualRows are not added to existingKeys, so duplicates within
                        ' annualRows itself are all appended.
                        For Each row As Dictionary(Of String, String) In annualRows
                            Dim grade As String = ""
                            Dim classNo As String = ""
                            row.TryGetValue("학년", grade)
                            row.TryGetValue("반", classNo)
                            If Not existingKeys.Contains(grade & "-" & classNo) Then result.AnnualTimetable.Add(row)
                        Next
                    End If
                Catch ex As Exception
                    result.ErrorMessage = ex.Message
                End Try
                Try
                    ' On failure DedicatedAnnual stays Nothing, and the next block still runs.
                    result.DedicatedAnnual = EasyEduWebApi.Load전담연간FromWeb(CityCode, SchoolName, Year)
                Catch ex As Exception
                End Try
                Try
                    ' Viewer rows are appended after the rows from the previous call, creating the
                    ' list if that call returned Nothing or threw.
                    Dim viewerRows As List(Of Dictionary(Of String, String)) = EasyEduWebApi.Load전담연간ViewerFromWeb(CityCode, SchoolName, Year)
                    If viewerRows IsNot Nothing AndAlso viewerRows.Count > 0 Then
                        If result.DedicatedAnnual Is Nothing Then result.DedicatedAnnual = New List(Of Dictionary(Of String, String))()
                        result.DedicatedAnnual.AddRange(viewerRows)
                    End If
                Catch ex As Exception
                End Try
                Try
                    ' The school name is trimmed and gets the "초등학교" suffix unless it already ends
                    ' with it; an empty name stays empty. The city comes from AppSettings.gCity,
                    ' not CityCode.
                    Dim fullSchoolName As String = If(SchoolName, "").Trim()
                    If fullSchoolName <> "" AndAlso Not fullSchoolName.EndsWith("초등학교") Then fullSchoolName &= "초등학교"
                    ' This assignment happens before NotifyLoaded is queued, so rosterRows is
                    ' already set when OnLoaded runs.
                    Owner.rosterRows = EduApiClient.GradeClassLoad(If(AppSettings.gCity, ""), fullSchoolName)
                Catch ex As Exception
                End Try
                Try
                    ' BuildExtraData runs to completion before the notification is queued; its
                    ' failures are ignored.
                    Owner.BuildExtraData(CityCode, SchoolName, Year, Semester)
                Catch ex As Exception
                End Try
                Try
                    ' BeginInvoke queues NotifyLoaded on the thread that owns the form's handle.
                    ' If the handle is not yet created or the form is disposed, OnLoaded is never
                    ' called; an exception from BeginInvoke itself is also ignored.
                    If Owner.IsHandleCreated AndAlso Not Owner.IsDisposed Then Owner.BeginInvoke(New System.Windows.Forms.MethodInvoker(AddressOf result.NotifyLoaded))
                Catch ex As Exception
                End Try
            End Sub
        End Class

        ''' <summary>
        ''' Carries the fetched lists and error text back to the form together with the loader that
        ''' produced them.
        ''' </summary>
        Friend NotInheritable Class LoadResult
            Public AnnualTimetable As List(Of Dictionary(Of String, String))
            Public DedicatedAnnual As List(Of Dictionary(Of String, String))
            Public ErrorMessage As String
            Public Loader As AllTimetableLoader

            ''' <summary>
            ''' Copies the two lists by reference plus ErrorMessage; Loader is not taken from source
            ''' and must be set separately, as LoadAllData does.
            ''' </summary>
            Public Sub New(source As LoadResult)
                If source IsNot Nothing Then
                    AnnualTimetable = source.AnnualTimetable
                    DedicatedAnnual = source.DedicatedAnnual
                    ErrorMessage = source.ErrorMessage
                End If
            End Sub

            ''' <summary>
            ''' Runs on the form's thread via BeginInvoke; the semester passed to OnLoaded comes
            ''' from the loader, not from this result.
            ''' </summary>
            Friend Sub NotifyLoaded()
                Loader.Owner.OnLoaded(AnnualTimetable, DedicatedAnnual, Loader.Semester, ErrorMessage)
            End Sub
        End Class
    End Class
End Namespace
