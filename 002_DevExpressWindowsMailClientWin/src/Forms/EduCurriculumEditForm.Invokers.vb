' Forwards the curriculum edit form's toolbar and menu actions to their handlers and declares the
' helper classes the form uses. A message filter logs mouse button messages and whether they
' landed inside fpSpread. Plain data holders describe dragged rows, academic-schedule entries and
' AI draft rows. Small closure-like classes keep public fields, including a reference to the
' owning form, and call back into it once their methods are wired to events. Their copy
' constructors copy only some fields, so references such as OwnerForm must be assigned afterwards.
' Dialog and database errors are shown through EduMsg, while logging and tool-window code swallows
' or logs them.
Imports System.Text
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports FarPoint.Win.Spread
Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Modules.YearTime

Namespace Forms

Partial Public Class EduCurriculumEditForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Passes Nothing as sender and EventArgs.Empty, so OnUnfixTimeClick and the other handlers
    ''' called this way must not depend on either argument.
    ''' </summary>
    Private Sub InvokeUnfixTimeClick()
        OnUnfixTimeClick(Nothing, EventArgs.Empty)
    End Sub

    Private Sub InvokeFixedView()
        OnFixedView(Nothing, EventArgs.Empty)
    End Sub

    Private Sub InvokeSave()
        OnSave(Nothing, EventArgs.Empty)
    End Sub

    Private Sub InvokeUndoLeft()
        OnUndoLeft(Nothing, EventArgs.Empty)
    End Sub

    Private Sub RunSaveAsOriginal()
        SaveAsOriginal()
    End Sub

    Private Sub RunLoadFromOriginal()
        LoadFromOriginal()
    End Sub

    Private Sub ShowPyeongseongPickerClicked()
        ShowPyeongseongPicker()
    End Sub

    Private Sub ShowKanDictPickerClicked()
        ShowKanDictPicker()
    End Sub

    Private Sub ShowCurriGeneratorClicked()
        ShowCurriGenerator()
    End Sub

    Private Sub AlignLookupButton()
        조회단추자리맞춤()
    End Sub

    Private Sub RestoreFooterText()
        ' Stops the notice timer first so it cannot fire after the footer is restored. The stored
        ' text is written back only when one exists, and clearing it afterwards makes a second
        ' call leave the label untouched.
        _알림타이머.Stop()
        If _알림원문 IsNot Nothing Then footerLabel.Text = _알림원문
        _알림원문 = Nothing
    End Sub

    Private Sub HandleSaveAsOriginal()
        SaveAsOriginal()
    End Sub

    Private Sub HandleLoadFromOriginal()
        LoadFromOriginal()
    End Sub

    Private Sub InvokeSampleMigration()
        RunSampleMigration()
    End Sub

    Private Sub InvokeChasiSort()
        OnChasiSort()
    End Sub

    Private Sub InvokeRestoreMenu()
        ShowRestoreMenu()
    End Sub

    ''' <summary>
    ''' Ignores sender and e and only opens the dialog, modal and owned by this form.
    ''' </summary>
    Private Sub HandleGradePromiseClick(ByVal sender As Object, ByVal e As EventArgs)
        ShowGradePromiseDialog()
    End Sub

    Private Sub ShowGradePromiseDialog()
        Try
            ' Using disposes the dialog after it closes. Any error while showing it is reported.
            Using dlg As New GradePromiseForm()
                dlg.ShowDialog(Me)
            End Using
        Catch ex As Exception
            EduMsg.Show("창 열기 실패: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try
    End Sub

    Private Sub InvokeOpenOutputForm()
        Open출력폼()
    End Sub

    Private Sub InvokeCurriGenerator()
        ShowCurriGenerator()
    End Sub

    Private Sub InvokePyeongseongPicker()
        ShowPyeongseongPicker()
    End Sub

    Private Sub InvokeKanDictPicker()
        ShowKanDictPicker()
    End Sub

    Private Sub InvokeAutoAdjustKanArea()
        AutoAdjustKanArea()
    End Sub

    Private Sub InvokeCleanKanAreaNames()
        CleanKanAreaNames()
    End Sub

    Private Sub InvokeSubjectShareDialog()
        ShowSubjectShareDialog()
    End Sub

    Private Sub BringToolFormToFront()
        ' Stops toolFrontTimer before acting so this runs once per timer start; any exception from
        ' TrackToolbar or toolForm is discarded and the form is left as it is.
        toolFrontTimer.Stop()
        Try
            TrackToolbar()
            toolForm.BringToFront()
        Catch
        End Try
    End Sub

    Private Sub OpenCurriGenerator()
        ShowCurriGenerator()
    End Sub

#Region "커서 라벨 드래그 (스프레드 내부 시각 안내)"

    ' 마우스(좌/우) 버튼 메시지를 로그 — 표(fpSpread) 안에서 눌렸는지도 함께 기록
    Private Class 마우스추적필터
        Implements System.Windows.Forms.IMessageFilter
        ''' <summary>
        ''' Form whose fpSpread each click is checked against; set once in the constructor.
        ''' </summary>
        Private ReadOnly _f As EduCurriculumEditForm
        Private _n As Integer = 0

        Public Sub New(ByVal f As EduCurriculumEditForm)
            _f = f
        End Sub

        ''' <summary>
        ''' Only observes messages: every path returns False, so each message still reaches its
        ''' control and the filter never consumes a click, even when logging throws.
        ''' </summary>
        Public Function PreFilterMessage(ByRef m As System.Windows.Forms.Message) As Boolean Implements System.Windows.Forms.IMessageFilter.PreFilterMessage
            Try
                ' Handles only left and right button down and up messages (&H201, &H202, &H204,
                ' &H205); any other message leaves at once.
                If m.Msg <> &H201 AndAlso m.Msg <> &H202 AndAlso m.Msg <> &H204 AndAlso m.Msg <> &H205 Then Return False
                ' FromChildHandle gives Nothing for a window that is not a WinForms control, and
                ' the log text then shows a placeholder instead of a type and name.
                Dim c As Control = Control.FromChildHandle(m.HWnd)
                Dim s As String = If(c Is Nothing, "(컨트롤 아님)", c.GetType().Name & "/" & c.Name)
                Dim sp As Boolean = False
                ' Walks up the parent chain so a click on a child window hosted inside fpSpread
                ' still counts as inside the grid.
                Dim p As Control = c
                While p IsNot Nothing
                    If p Is _f.fpSpread Then
                        sp = True : Exit While
                    End If
                    p = p.Parent
                End While

                ' LParam packs the client point with x in the low 16 bits and y in the high 16
                ' bits, each a signed short. Shifting left 16 then right 16 sign-extends the low
                ' word, so LParam &H00320014 logs pt=(20,50).
                Dim mx As Integer = m.LParam.ToInt32()
                마우스추적($"메시지 {If(m.Msg = &H201, "LBUTTONDOWN", If(m.Msg = &H202, "LBUTTONUP", If(m.Msg = &H204, "RBUTTONDOWN", "RBUTTONUP")))} hwnd={m.HWnd} {s} 표안={sp} pt=({CShort((mx << 16) >> 16)},{CShort(mx >> 16)})")
            Catch
            End Try
            Return False
        End Function
    End Class

    '<summary>드래그 원본 한 행의 내용.</summary>
    <Serializable>
    Private Class CurriculumDragPayload
        ''' <summary>
        ''' Every member is a public field of a serializable type (IntPtr, String, Integer, Boolean
        ''' and arrays of Object and Color), as [Serializable] requires for binary serialization;
        ''' any Object stored in Values must itself be serializable.
        ''' </summary>
        Public SourceFormHandle As IntPtr
        Public SourceTag As String
        Public SourceRow As Integer ' 원본 행 인덱스
        Public Values() As Object
        Public BackColors() As Color
        Public ForeColors() As Color
        Public IsFixedRow As Boolean
        Public IsEventRow As Boolean
    End Class

#End Region

#Region "학사일정 반영"

    '<summary>학사일정에서 뽑은 수업 항목 하나 (출처 "학" = 학사일정)</summary>
    Private Class HakAutoEntry
        ''' <summary>
        ''' A date left at Date.MinValue marks an entry with no date, which CompareEntries sorts
        ''' after every dated entry.
        ''' </summary>
        Public 날짜 As Date
        Public 요일 As String = ""
        Public 교시 As Integer
        Public 교과코드 As String = ""
        Public 교과명 As String = ""
        Public 순번 As Integer
        Public 단원명 As String = ""
        Public 차시 As String = ""
        Public 학습주제 As String = ""
        ''' <summary>
        ''' Compared against "학" by IsSchoolSource, IsSchoolEntry and IsNotSchoolEntry; like the
        ''' other string fields it starts as "".
        ''' </summary>
        Public 출처 As String = ""
    End Class

#End Region

    ''' <summary>AI 지도안 표준화 후 행 단위 데이터</summary>
    Public Class AiDraftRow
        ''' <summary>
        ''' Every property starts as "" so a row filled from partial data still reads as empty
        ''' strings rather than Nothing.
        ''' </summary>
        Public Property Subject As String = ""
        Public Property MajorUnit As String = ""
        Public Property Topic As String = ""
        Public Property Lesson As String = ""
        Public Property LearningGoal As String = ""
        Public Property KeyPoint As String = ""
        Public Property Keyword1 As String = ""
        Public Property Keyword2 As String = ""
        Public Property Keyword3 As String = ""
    End Class

    ''' <summary>
    ''' The Shared delegate fields hold one value for all form instances and stay Nothing until
    ''' assigned; Instance is the single object whose instance methods below can be bound to them.
    ''' </summary>
    <Serializable>
    Friend NotInheritable Class DelegateCache
        Public Shared ReadOnly Instance As DelegateCache = New DelegateCache()
        Public Shared MouseDownHandler As MouseEventHandler
        Public Shared MouseUpHandler As MouseEventHandler
        Public Shared CellClickHandler As CellClickEventHandler
        Public Shared IsNonEmptyText As Func(Of String, Boolean)
        Public Shared ParseLeadingNumber As Func(Of String, Integer)
        Public Shared JoinSelectedValues As IndexedFunc(Of String(), Integer, String)
        Public Shared ToDisplayText As ObjectFunc(Of Object, String)
        Public Shared IsButtonEnabled As Func(Of SimpleButton, Boolean)
        Public Shared IsTextFiltered As Func(Of String, Boolean)
        Public Shared GetHakkiRowIndex As Func(Of EduCurriculumEditForm, Integer)
        Public Shared IsSubjectMatch As Func(Of String, Boolean)
        Public Shared IsPublisherMatch As Func(Of String, Boolean)
        Public Shared NormalizeCode As Func(Of String, String)
        Public Shared CreateColorButton As Func(Of String, Integer, Integer, Color, Button)
        Public Shared CountByName As StartTimeFunc(Of String, Integer)
        Public Shared GetParentForm As Func(Of Form)
        Public Shared GetActiveForm As Func(Of Form)
        Public Shared NormalizeName As Func(Of String, String)
        Public Shared IsNonEmptyCell As Func(Of String, Boolean)
        Public Shared CreateSimpleButton As Func(Of String, Color, Integer, SimpleButton)
        Public Shared KeyValueToText As Func(Of KeyValuePair(Of Integer, String), String)
        Public Shared TupleToText As Func(Of (String, String, Integer, String, String), String)
        Public Shared GroupToText As Func(Of IGrouping(Of String, (String, String, Integer, String, String)), String)
        Public Shared YearEntryToText As Func(Of YearGridEntry, String)
        Public Shared TrimText As Func(Of String, String)
        Public Shared IsPositiveRow As Func(Of Integer, Boolean)
        Public Shared ToTrimmedString As ObjectFunc(Of Object, String)
        Public Shared IdentityIndex As Func(Of Integer, Integer)
        Public Shared IsDataRowValid As Func(Of DataRow, Boolean)
        Public Shared GetDataRowCode As Func(Of DataRow, Integer)
        Public Shared IsPendingItem As Predicate(Of RelatedAreaService.PendingItem)
        Public Shared StripSpaces As Func(Of String, String)
        Public Shared RemoveTabs As Func(Of String, String)
        Public Shared ToUpperCode As Func(Of String, String)
        Public Shared ToLowerCode As Func(Of String, String)
        Public Shared ExtractNumber As Func(Of String, String)
        Public Shared FormatLabel As Func(Of String, String)
        Public Shared DataRowToText As Func(Of DataRow, String)

        Friend Function GetHakkiIndex(ByVal w As EduCurriculumEditForm) As Integer
            ' Returns 0 when hakki contains "1" anywhere and 1 otherwise: hakki "2" gives 1. Only
            ' containment is tested, so any value holding a "1" gives 0.
            Return If(w.hakki.Contains("1"), 0, 1)
        End Function

        Friend Function ToTrimmedText(ByVal o As Object) As String
            ' Removes every space and tab, not only those at the ends, so "a b" & vbTab & "c"
            ' becomes "abc"; Convert.ToString turns Nothing into "", so a null cell yields ""
            ' instead of an exception.
            Return Convert.ToString(o).Replace(" ", "").Replace(vbTab, "").Trim()
        End Function

        Private Function IsSchoolSource(ByVal x As HakAutoEntry) As Boolean
            Return x.출처 = "학"
        End Function

        Friend Function Identity(ByVal k As Integer) As Integer
            Return k
        End Function

        Private Function CompareEntries(ByVal a As HakAutoEntry, ByVal b As HakAutoEntry) As Integer
            ' Orders undated entries after all dated ones, then by date, then by 교시. For example,
            ' period 2 on one day, period 1 on the same day and an undated entry sort as period 1,
            ' period 2, undated. Two undated entries have equal dates and fall through to the 교시
            ' comparison.
            Dim aEmpty As Boolean = (a.날짜 = Date.MinValue)
            Dim bEmpty As Boolean = (b.날짜 = Date.MinValue)
            If aEmpty <> bEmpty Then
                Return If(aEmpty, 1, -1)
            ElseIf a.날짜 <> b.날짜 Then
                Return a.날짜.CompareTo(b.날짜)
            Else
                Return a.교시.CompareTo(b.교시)
            End If
        End Function

        Private Function IsSchoolEntry(ByVal x As HakAutoEntry) As Boolean
            Return x.출처 = "학"
        End Function

        Private Function IsNotSchoolEntry(ByVal x As HakAutoEntry) As Boolean
            Return x.출처 <> "학"
        End Function

        Friend Function GetSubjectLabel(ByVal c As String) As String
            ' Both label functions forward to the shared SubjLabel, so they return the same text
            ' for the same code.
            Return EduCurriculumEditForm.SubjLabel(c)
        End Function

        Friend Function GetSubjectLabelText(ByVal c As String) As String
            Return EduCurriculumEditForm.SubjLabel(c)
        End Function
    End Class

    Friend NotInheritable Class PublisherRegistration
        Public SchoolCode As String
        Public PublisherName As String
        Public OwnerForm As EduCurriculumEditForm

        Friend Sub OnUnregisterClick(ByVal s As Object, ByVal ev As EventArgs)
            ' Deletes the stored choice before touching cachedSchoolByCode, so a failed delete
            ' leaves the cache and buttons unchanged and only the error is shown. When the cache
            ' is Nothing, only the database and buttons are updated.
            Try
                EasyEduDb.Delete학교검인정선택(OwnerForm.thak, SchoolCode, OwnerForm.currentSubject, OwnerForm.tyear)
                If OwnerForm.cachedSchoolByCode IsNot Nothing Then OwnerForm.cachedSchoolByCode.Remove(OwnerForm.currentSubject)
                OwnerForm.RefreshPublisherButtons()
            Catch ex As Exception
                EduMsg.Show("등록 해제 실패: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End Try
        End Sub

        Friend Sub OnRegisterClick(ByVal s As Object, ByVal ev As EventArgs)
            ' Saves first, then adds or replaces PublisherName under currentSubject in the cache
            ' and refreshes the buttons before asking about the sample; answering No keeps the
            ' registration without loading anything.
            Try
                EasyEduDb.Save학교검인정선택(OwnerForm.thak, SchoolCode, OwnerForm.currentSubject, PublisherName, OwnerForm.tyear, "")
                If OwnerForm.cachedSchoolByCode IsNot Nothing Then OwnerForm.cachedSchoolByCode(OwnerForm.currentSubject) = PublisherName
                OwnerForm.RefreshPublisherButtons()
                Dim answer As System.Windows.Forms.DialogResult = EduMsg.Show("'" & PublisherName & "' 을(를) 등록했습니다. 샘플을 바로 불러올까요?", "지금 적용", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If answer = System.Windows.Forms.DialogResult.Yes Then OwnerForm.LoadSampleFromDbDirect(PublisherName)
            Catch ex As Exception
                EduMsg.Show("등록 실패: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End Try
        End Sub
    End Class

    Friend NotInheritable Class DumpLogger
        Public Log As StringBuilder
        Public OwnerForm As EduCurriculumEditForm

        Public Sub New(ByVal other As DumpLogger)
            ' Copies only Log. OwnerForm must be set before AppendDumpLog runs, and Log must not
            ' be Nothing, because even the error path appends to it.
            If other IsNot Nothing Then Log = other.Log
        End Sub

        ''' <summary>
        ''' Writes two lines under tag: a summary of filled rows, then the row-header date keys. An
        ''' exception while reading the sheet is caught and logged as one line with the same tag.
        ''' </summary>
        Friend Sub AppendDumpLog(ByVal tag As String)
            Try
                Dim sheet As SheetView = OwnerForm.fpSpread.ActiveSheet
                Dim filledCount As Integer = 0
                Dim firstInfo As String = "(빈 그리드)"
                ' Starts at row 1, skipping row 0, and reads at most 400 rows. A row counts as
                ' filled when column 31 holds non-blank text, and the first such row also records
                ' columns 22 and 24.
                For k As Integer = 1 To Math.Min(sheet.RowCount - 1, 400)
                    Dim topic As String = If(sheet.Cells(k, 31).Value, "").ToString().Trim()
                    If topic <> "" Then
                        filledCount += 1
                        If filledCount = 1 Then firstInfo = "r" & k & " 대단원='" & If(sheet.Cells(k, 22).Value, "").ToString() & "' 단원='" & If(sheet.Cells(k, 24).Value, "").ToString() & "' 주제='" & topic & "'"
                    End If
                Next
                Log.AppendLine(tag & " | hakki=" & OwnerForm.hakki & " 교과=" & OwnerForm.currentSubject & " 채워진행=" & filledCount & " | " & firstInfo)

                Dim dateRows As Integer = 0
                Dim oppositeRows As Integer = 0
                Dim hiddenRows As Integer = 0
                Dim firstKey As String = ""
                Dim lastKey As String = ""
                Dim isFirstSem As Boolean = OwnerForm.hakki.Contains("1")
                ' This second pass covers every row after row 0 with no 400 limit; hidden rows are
                ' only counted, and visible rows whose header key is blank or "미적용" are skipped.
                For p As Integer = 1 To sheet.RowCount - 1
                    If Not sheet.Rows(p).Visible Then
                        hiddenRows += 1
                    Else
                        Dim key As String = ""
                        If sheet.RowHeader.Columns.Count > 0 Then key = If(sheet.RowHeader.Cells(p, 0).Value, "").ToString().Trim()
                        If key = "" OrElse key = "미적용" Then Continue For
                        dateRows += 1
                        If firstKey = "" Then firstKey = key
                        lastKey = key
                        Dim month As Integer = 0
                        ' The month is the number before the first dot; a key with no dot, a
                        ' leading dot or a non-numeric prefix leaves month at 0 and is never
                        ' counted as opposite.
                        Dim dot As Integer = key.IndexOf("."c)
                        If dot > 0 Then Integer.TryParse(key.Substring(0, dot), month)
                        ' Months 3 to 7 count as the first semester, and a row is opposite when
                        ' that test disagrees with isFirstSem. Key "9.1" with a hakki containing
                        ' "1" gives month 9 and False <> True, so it is counted, while "4.2" is
                        ' not.
                        If month > 0 AndAlso ((month >= 3 AndAlso month <= 7) <> isFirstSem) Then oppositeRows += 1
                    End If
                Next
                Log.AppendLine("   ↳ 날짜행=" & dateRows & " 반대학기날짜=" & oppositeRows & " 숨김행=" & hiddenRows & " 첫=" & firstKey & " 끝=" & lastKey)
            Catch ex As Exception
                Log.AppendLine(tag & " | dump 예외: " & ex.Message)
            End Try
        End Sub
    End Class

    Friend NotInheritable Class RowKeyReader
        Public Sheet As SheetView
        Public ColumnIndex As Integer

        Public Sub New(ByVal other As RowKeyReader)
            If other IsNot Nothing Then
                Sheet = other.Sheet
                ColumnIndex = other.ColumnIndex
            End If
        End Sub

        ''' <summary>
        ''' Reads header column 0, so the sheet needs at least one row-header column; a Nothing
        ''' value becomes "" and the text is trimmed, whereas ReadCellText returns cell text
        ''' untrimmed.
        ''' </summary>
        Friend Function ReadRowKey(ByVal r As Integer) As String
            Return If(Sheet.RowHeader.Cells(r, 0).Value, "").ToString().Trim()
        End Function

        Friend Function ReadCellText(ByVal r As Integer) As String
            Return If(Sheet.Cells(r, ColumnIndex).Value, "").ToString()
        End Function
    End Class

    Friend NotInheritable Class CellTextReader
        Public Sheet As SheetView
        Public ColumnIndex As Integer

        Public Sub New(ByVal other As CellTextReader)
            If other IsNot Nothing Then
                Sheet = other.Sheet
                ColumnIndex = other.ColumnIndex
            End If
        End Sub

        Friend Function ReadText(ByVal r As Integer) As String
            ' Same read as RowKeyReader.ReadCellText: Nothing becomes "" and surrounding
            ' whitespace is kept.
            Return If(Sheet.Cells(r, ColumnIndex).Value, "").ToString()
        End Function
    End Class

    Friend NotInheritable Class OtherSubjectMenuClosure
        Public SubjectPair As (String, String)
        Public OwnerForm As EduCurriculumEditForm

        Public Sub New(ByVal other As OtherSubjectMenuClosure)
            ' Copies only SubjectPair; OwnerForm must be assigned before OnSelectOtherSubject is
            ' attached to a menu item.
            If other IsNot Nothing Then SubjectPair = other.SubjectPair
        End Sub

        Friend Sub OnSelectOtherSubject(ByVal s As Object, ByVal ev As EventArgs)
            ' Passes Item1 and Item2 in that order to SelectOtherSubject; the event arguments are
            ' ignored.
            OwnerForm.SelectOtherSubject(SubjectPair.Item1, SubjectPair.Item2)
        End Sub
    End Class

    Friend NotInheritable Class RowInsertActions
        Public PrimaryRows As List(Of Integer)
        Public SecondaryRows As List(Of Integer)
        Public OwnerForm As EduCurriculumEditForm

        Public Sub New(ByVal other As RowInsertActions)
            ' Copies the list references, not their contents, so both objects see later changes to
            ' the same lists; OwnerForm is not copied.
            If other IsNot Nothing Then
                PrimaryRows = other.PrimaryRows
                SecondaryRows = other.SecondaryRows
            End If
        End Sub

        Friend Sub InsertPrimaryRowsBefore()
            ' Passes -1 for the before variant and 1 for the after variant; the secondary rows
            ' have only a before insert and a delete.
            OwnerForm.InsertRowsAt(-1, PrimaryRows)
        End Sub

        Friend Sub InsertPrimaryRowsAfter()
            OwnerForm.InsertRowsAt(1, PrimaryRows)
        End Sub

        Friend Sub DeletePrimaryRows()
            OwnerForm.DeleteRowsAt(PrimaryRows)
        End Sub

        Friend Sub InsertSecondaryRowsBefore()
            OwnerForm.InsertRowsAt(-1, SecondaryRows)
        End Sub

        Friend Sub DeleteSecondaryRows()
            OwnerForm.DeleteRowsAt(SecondaryRows)
        End Sub
    End Class

    Friend NotInheritable Class MixedRowTestState
        Public Rows As List(Of Integer)
        Public RowActions As RowInsertActions

        Public Sub New(ByVal other As MixedRowTestState)
            ' Copies Rows only; RowActions and its OwnerForm must be set before DeleteRows runs.
            If other IsNot Nothing Then Rows = other.Rows
        End Sub

        Friend Sub DeleteRows()
            RowActions.OwnerForm.DeleteRowsAt(Rows)
        End Sub
    End Class

    Partial Friend NotInheritable Class CurriculumShareActions
        Public HeaderPanel As Panel
        Public SubtitleText As String
        Public FilterCheckBox As CheckBox
        Public ResultGrid As DataGridView
        Public StatusLabel As Label
        Public FormatBanName As Func(Of String, String)
        Public OnCompleted As Action
        Public Context As ShareContext

        Public Sub New(ByVal other As CurriculumShareActions)
            ' Copies every field except Context, which PaintHeader reads for the subject name, so
            ' Context must be set separately.
            If other IsNot Nothing Then
                HeaderPanel = other.HeaderPanel
                SubtitleText = other.SubtitleText
                FilterCheckBox = other.FilterCheckBox
                ResultGrid = other.ResultGrid
                StatusLabel = other.StatusLabel
                FormatBanName = other.FormatBanName
                OnCompleted = other.OnCompleted
            End If
        End Sub

        Friend Sub PaintHeader(ByVal hs As Object, ByVal he As PaintEventArgs)
            Dim rect As Rectangle = HeaderPanel.ClientRectangle
            ' Returns early for a zero-width panel because LinearGradientBrush throws on an empty
            ' rectangle; otherwise it paints a vertical blue gradient, then the title with
            ' Context.Curriculum.SubjectName and SubtitleText beneath it.
            If Not (rect.Width > 0) Then Return
            Using backBrush As New LinearGradientBrush(rect, Color.FromArgb(54, 142, 206), Color.FromArgb(28, 104, 170), LinearGradientMode.Vertical)
                he.Graphics.FillRectangle(backBrush, rect)
            End Using
            ' ClearType grid fitting is set before either DrawString call so both lines use it;
            ' each font and brush is released by its Using block once drawing ends.
            he.Graphics.TextRenderingHint = TextRenderingHint.ClearTypeGridFit
            Using titleFont As New Font("맑은 고딕", 13.5F, FontStyle.Bold)
                Using subFont As New Font("맑은 고딕", 9.5F)
                    Using subBrush As New SolidBrush(Color.FromArgb(214, 236, 252))
                        he.Graphics.DrawString("과목 공유(" & Context.Curriculum.SubjectName & ")", titleFont, Brushes.White, 20.0F, 8.0F)
                        he.Graphics.DrawString(SubtitleText, subFont, subBrush, 22.0F, 40.0F)
                    End Using
                End Using
            End Using
        End Sub
    End Class

End Class

End Namespace
