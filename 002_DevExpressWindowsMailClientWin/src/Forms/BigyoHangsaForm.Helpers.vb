' Helpers for BigyoHangsaForm: entry points for automated tests and diagnostics, plus small nested
' classes that carry state for event handlers and comparers. The form's own methods do the real
' work, such as saving, row edits, export and record transfer. The nested classes mostly forward
' clicks to those methods, using row numbers or list selections captured when the handler was
' built. Most nested classes have a copy constructor that copies only their data fields and shares
' the same object references. Links back to the form or dialog (Form, Owner, Context, State) are
' not copied, so the caller must assign them before any handler runs.
Imports Connector3.DBService
Imports DevExpress.WindowsMailClient.Win.Declarations
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.Bigyo
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports DevExpress.WindowsMailClient.Win.Modules.Output
Imports DevExpress.WindowsMailClient.Win.Modules.Spread
Imports DevExpress.WindowsMailClient.Win.Utils
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Data.SQLite
Imports System.IO
Imports System.Web.Security.AntiXss
Imports DevExpress.WindowsMailClient.Win.Declarations.PageVariable

Namespace Forms
Partial Public Class BigyoHangsaForm
    Inherits EduXtraForm

    ' 오토테스트용 침묵모드. True면 결과 MsgBox를 건너뛴다.

    '과목 시트 덤프
    Private Sub DumpSubjectSheet()
        ' BeginInvoke queues the dump on the form's UI thread, so it runs after the current event
        ' finishes rather than inside the caller.
        BeginInvoke(New MethodInvoker(Sub()
                                          Try
                                              Dim sheet As SheetView = Spread.ActiveSheet
                                              Dim sb As New System.Text.StringBuilder()
                                              ' Row 0 is skipped. Each later row is written out
                                              ' unless both column 5 (grade) and column 8 (value)
                                              ' are empty.
                                              For r = 1 To sheet.RowCount - 1
                                                  Dim grade = CellText(sheet, r, 5)
                                                  Dim value = CellText(sheet, r, 8)
                                                  If grade = "" AndAlso value = "" Then Continue For
                                                  ' Only a ComboBoxCellType set on the cell itself is
                                                  ' listed. If the cell has none, a fixed placeholder
                                                  ' is written, because the combo then comes from the
                                                  ' column.
                                                  Dim combo = TryCast(sheet.Cells(r, 8).CellType, ComboBoxCellType)
                                                  Dim items As String = If(combo Is Nothing OrElse combo.Items Is Nothing, "(열기본콤보)", String.Join("|", combo.Items))
                                                  sb.AppendLine(String.Format("r{0} 학년={1} 값={2} items=[{3}]", r, grade, value, items))
                                              Next
                                              ' The whole dump overwrites the same log file on
                                              ' each run.
                                              File.WriteAllText("C:\Easyedu_New\bin\Debug\subjdump.log", sb.ToString())
                                          Catch ex As Exception
                                              ' If the dump fails, the error message goes to the
                                              ' same file instead. A failure of that write is
                                              ' ignored.
                                              Try
                                                  File.WriteAllText("C:\Easyedu_New\bin\Debug\subjdump.log", "ERR " & ex.Message)
                                              Catch
                                              End Try
                                          End Try
                                      End Sub))
    End Sub

    ''' <summary>
    ''' This and the next two Start methods only call the matching Run method, which gives tests one
    ''' fixed name to call each routine.
    ''' </summary>
    Private Sub StartAutoSaveTest()
        RunAutoSaveTest()
    End Sub

    '웹시드
    Private Sub StartWebSeed()
        RunWebSeed()
    End Sub

    '한글출력
    Private Sub StartHwpTest()
        RunHwpTest()
    End Sub

    Private Sub SaveAndClose()
        ' The flag is set only for the duration of OnSave and is cleared before Close runs.
        suppressMsgBox = True
        OnSave()
        suppressMsgBox = False
        Close()
    End Sub

    Private Sub ActivateAndFocus()
        ' Any error from Activate or BringToFront is ignored, so a failed focus attempt never
        ' stops the caller.
        Try
            Activate()
            BringToFront()
        Catch ex As Exception

        End Try
    End Sub

    Friend NotInheritable Class ReferenceRowScope
        ''' <summary>
        ''' The same dictionary instance is shared with the scope this one was copied from.
        ''' </summary>
        Public Values As Dictionary(Of String, String)

        Public Sub New(other As ReferenceRowScope)
            If other IsNot Nothing Then Values = other.Values
        End Sub

        Friend Function GetValueOrEmpty(key As String) As String
            Dim value As String = ""
            ' A missing key and a key stored with Nothing both return "". Values must be assigned
            ' first, or TryGetValue fails on Nothing.
            If Values.TryGetValue(key, value) Then Return If(value, "") Else Return ""
        End Function
    End Class

    Friend NotInheritable Class ExportContext
        Public OutputFolder As String
        Public Form As BigyoHangsaForm

        Friend Function ExportHwp(tag As String) As String
            ' The school name passes through the form's FixSchool before it reaches the exporter.
            ' The exporter reads data from the form's Spread grid.
            Dim exporter = New BigyoHwpExporter(OutputFolder, AppSettings.gYear, Form.FixSchool(AppSettings.gSchool), Form.Spread)
            exporter.Export()
            Return "열었습니다"
        End Function

        Friend Function ExportAndConvert(tag As String) As String
            ' RunAutoTest is handed over as an Action, along with the output subfolder inside
            ' OutputFolder, and the method returns MakeThenConvert's string result.
            Return HwpToDocx.MakeThenConvert(New Action(AddressOf RunAutoTest), Path.Combine(OutputFolder, "한글출력자료"))
        End Function

        Friend Sub RunAutoTest()
            Dim exporter = New BigyoHwpExporter(OutputFolder, AppSettings.gYear, Form.FixSchool(AppSettings.gSchool), Form.Spread)
            ' AutoTestMode must be set before Export, which is the only difference from ExportHwp.
            exporter.AutoTestMode = True
            exporter.Export()
        End Sub
    End Class

    '옛 담당 자료 옮기기
    Friend NotInheritable Class OldTeacherTransferHandler
        Public SourceList As ListBox
        Public TargetList As ListBox
        ''' <summary>
        ''' These keys are indexed in step with SourceList's items, so SourceKeys(i) belongs to the
        ''' item at position i.
        ''' </summary>
        Public SourceKeys As List(Of String)
        Public Context As TransferDialogContext

        Public Sub New(other As OldTeacherTransferHandler)
            If other IsNot Nothing Then
                SourceList = other.SourceList
                TargetList = other.TargetList
                SourceKeys = other.SourceKeys
            End If
        End Sub

        Friend Sub OnConfirmClick(sender As Object, e As EventArgs)
            TransferRecords()
        End Sub

        Friend Sub TransferRecords()
            ' Nothing happens unless an item is selected in both lists.
            If SourceList.SelectedIndex < 0 OrElse TargetList.SelectedIndex < 0 Then Return
            Dim sourceKey = SourceKeys(SourceList.SelectedIndex)
            Dim target = TargetList.SelectedItem.ToString()
            Dim shownName = BigyoRoster.보일이름(sourceKey, Context.State.Subjects)
            ' If the user answers anything other than OK, the method returns before any data is
            ' moved and the dialog stays open.
            If EduMsg.Show(Context.State.Owner, shownName & " 의 자료를" & vbCrLf & target & " 의 것으로 옮길까요?", "옛 담당 자료 옮기기", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> System.Windows.Forms.DialogResult.OK Then Return
            ' The year, semester, department, records and subjects all come from the shared
            ' SchoolLoadContext, so Context.State must be filled in before a click.
            Dim result = Context.State.Owner.옮기기실행(Context.State.SchoolYear, Context.State.Semester, Context.State.Department, sourceKey, target, Context.State.Records, Context.State.Subjects)
            EduMsg.Show(Context.State.Owner, result, "옛 담당 자료 옮기기")
            ' Setting DialogResult on the dialog closes it when it is shown modally, and the
            ' caller receives OK.
            Context.Dialog.DialogResult = System.Windows.Forms.DialogResult.OK
        End Sub
    End Class

    Friend NotInheritable Class SchoolLoadContext
        Public Subjects As String()
        Public SchoolYear As String
        Public Semester As String
        Public Department As String
        Public Records As List(Of Dictionary(Of String, String))
        Public Owner As BigyoHangsaForm

        ''' <summary>
        ''' Owner is not copied and must be assigned separately.
        ''' </summary>
        Public Sub New(other As SchoolLoadContext)
            If other IsNot Nothing Then
                Subjects = other.Subjects
                SchoolYear = other.SchoolYear
                Semester = other.Semester
                Department = other.Department
                Records = other.Records
            End If
        End Sub
    End Class

    Friend NotInheritable Class TransferDialogContext
        Public Dialog As DevExpress.XtraEditors.XtraForm
        Public State As SchoolLoadContext

        Public Sub New(other As TransferDialogContext)
            ' Only Dialog is copied. State must be assigned before TransferRecords runs.
            If other IsNot Nothing Then Dialog = other.Dialog
        End Sub
    End Class

    '학년별 반 집계
    Friend NotInheritable Class ClassStatsState
        ''' <summary>
        ''' ListByKey keeps class numbers for each grade in first-seen order. SetByKey holds the
        ''' same numbers for duplicate checks.
        ''' </summary>
        Public ListByKey As Dictionary(Of Integer, List(Of Integer))
        Public SetByKey As Dictionary(Of Integer, HashSet(Of Integer))

        Public Sub New(other As ClassStatsState)
            If other IsNot Nothing Then
                ListByKey = other.ListByKey
                SetByKey = other.SetByKey
            End If
        End Sub

        Friend Sub AddPair(grade As Integer, classNo As Integer)
            ' A grade or class number of zero or less is dropped without notice.
            If grade < 1 OrElse classNo < 1 Then Return
            ' Both dictionaries get their entry for a grade together, so checking only ListByKey
            ' is enough. Both must be non-Nothing.
            If Not ListByKey.ContainsKey(grade) Then
                ListByKey(grade) = New List(Of Integer)
                SetByKey(grade) = New HashSet(Of Integer)
            End If
            ' HashSet.Add returns False for a repeat, so the list stays free of duplicates. For
            ' example, adding (2,3), (2,1) and then (2,3) leaves ListByKey(2) as [3, 1].
            If SetByKey(grade).Add(classNo) Then ListByKey(grade).Add(classNo)
        End Sub
    End Class

    Friend NotInheritable Class ClassStatsPopupParts
        Public Dialog As Form
        Public CloseButton As Button
        Public ButtonPanel As Panel

        Public Sub New(other As ClassStatsPopupParts)
            If other IsNot Nothing Then
                Dialog = other.Dialog
                CloseButton = other.CloseButton
                ButtonPanel = other.ButtonPanel
            End If
        End Sub

        Friend Sub OnCloseClick(sender As Object, e As EventArgs)
            CloseForm()
        End Sub

        Friend Sub CloseForm()
            Dialog.Close()
        End Sub

        Friend Sub OnPanelResize(sender As Object, e As EventArgs)
            ' Moving the button on each resize keeps it pinned near the panel's right edge and
            ' centred vertically.
            LayoutCloseButton()
        End Sub

        Friend Sub LayoutCloseButton()
            ' The right margin is 16 pixels. The top is centred with integer
            ' division: a panel height of 40 and a button height of 23 give 8.
            CloseButton.Left = ButtonPanel.ClientSize.Width - CloseButton.Width - 16
            CloseButton.Top = (ButtonPanel.ClientSize.Height - CloseButton.Height) \ 2
        End Sub

        Friend Sub OnEscapeKey(sender As Object, e As KeyEventArgs)
            If e.KeyCode = Keys.Escape Then Dialog.Close()
        End Sub

        Friend Sub OnSafeCloseClick(sender As Object, e As EventArgs)
            CloseSafely()
        End Sub

        ''' <summary>
        ''' Unlike CloseForm, this version ignores any exception thrown by Close.
        ''' </summary>
        Friend Sub CloseSafely()
            Try
                Dialog.Close()
            Catch ex As Exception

            End Try
        End Sub
    End Class

    '그리드 우클릭 메뉴
    Friend NotInheritable Class GridClickContext
        ''' <summary>
        ''' FromRow and ToRow bound the range used by confirm and unshare. The single-row actions
        ''' use ClickArgs.Row instead.
        ''' </summary>
        Public FromRow As Integer
        Public ToRow As Integer
        Public ClickArgs As CellClickEventArgs
        Public Form As BigyoHangsaForm

        Public Sub New(other As GridClickContext)
            If other IsNot Nothing Then
                FromRow = other.FromRow
                ToRow = other.ToRow
                ClickArgs = other.ClickArgs
            End If
        End Sub

        Friend Sub OnConfirmRowsClick(sender As Object, e As EventArgs)
            ConfirmSelectedRows()
        End Sub

        Friend Sub ConfirmSelectedRows()
            Form.ConfirmRows(FromRow, ToRow)
        End Sub

        Friend Sub OnUnshareClick(sender As Object, e As EventArgs)
            UnshareSelectedRows()
        End Sub

        Friend Sub UnshareSelectedRows()
            Form.UnshareRows(FromRow, ToRow)
        End Sub

        Friend Sub OnCopyClick(sender As Object, e As EventArgs)
            CopyClickedRow()
        End Sub

        Friend Sub CopyClickedRow()
            Form.CopyRow(ClickArgs.Row)
        End Sub

        Friend Sub OnPasteClick(sender As Object, e As EventArgs)
            PasteRowBelowClicked()
        End Sub

        Friend Sub PasteRowBelowClicked()
            Form.PasteRowBelow(ClickArgs.Row)
        End Sub

        Friend Sub OnInsertBelowClick(sender As Object, e As EventArgs)
            InsertEmptyRowBelow()
        End Sub

        Friend Sub InsertEmptyRowBelow()
            Form.InsertEmptyBelow(ClickArgs.Row)
        End Sub

        Friend Sub OnInsertAboveClick(sender As Object, e As EventArgs)
            InsertEmptyRowAbove()
        End Sub

        Friend Sub InsertEmptyRowAbove()
            Form.InsertEmptyAbove(ClickArgs.Row)
        End Sub

        Friend Sub OnDeleteClick(sender As Object, e As EventArgs)
            DeleteClickedRow()
        End Sub

        Friend Sub DeleteClickedRow()
            Try
                ' The active cell is moved to column 2 of the clicked row before OnDelRow runs. If
                ' that move fails, the error is ignored and the delete still runs.
                Form.Spread.ActiveSheet.SetActiveCell(ClickArgs.Row, 2)
            Catch ex As Exception

            End Try
            Form.OnDelRow()
        End Sub
    End Class

    '행사 찾아가기
    Friend NotInheritable Class EventNavContext
        Public SearchText As String
        Public SearchCode As String
        Public Form As BigyoHangsaForm

        Public Sub New(other As EventNavContext)
            If other IsNot Nothing Then
                SearchText = other.SearchText
                SearchCode = other.SearchCode
            End If
        End Sub

        Friend Sub FindAndSelectRow()
            Try
                If Form.Spread Is Nothing OrElse Form.Spread.Sheets.Count = 0 Then Return
                Dim sheet As SheetView = Form.Spread.ActiveSheet
                ' The search text is trimmed. A row matches when its column-7 text is non-empty
                ' and contains that text.
                Dim needle = SearchText.Trim()
                Dim found As Integer = -1
                For r = 0 To sheet.RowCount - 1
                    Dim text = Convert.ToString(sheet.Cells(r, 7).Value)
                    If text = "" OrElse Not text.Contains(needle) Then Continue For
                    If SearchCode <> "" Then
                        ' Dots and slashes in the row's column-2 code become dashes before
                        ' comparison.
                        Dim code = Convert.ToString(sheet.Cells(r, 2).Value).Replace(".", "-").Replace("/", "-")
                        ' The code counts as a match when either string contains the other, or
                        ' when SearchCode ends with the code minus its leading zeros. For example,
                        ' code "007" trims to "7", so SearchCode "A-7" matches. An empty code
                        ' always matches, because every string contains "".
                        If Not SearchCode.Contains(code) AndAlso Not code.Contains(SearchCode) AndAlso Not SearchCode.EndsWith(code.TrimStart("0"c)) Then
                            ' A row whose text matches but whose code does not is kept only as a
                            ' fallback. The earliest such row is used when no row matches both.
                            If found < 0 Then found = r
                            Continue For
                        End If
                    End If
                    found = r
                    Exit For
                Next
                If found < 0 Then Return
                ' Selecting a cell in column 7 and then the full row makes the whole row appear
                ' highlighted.
                sheet.SetActiveCell(found, 7)
                ' Selection, scrolling and focus each have their own Try, so a failure in one does
                ' not skip the rest. The outer Try ignores every other error.
                Try
                    sheet.ClearSelection()
                    sheet.AddSelection(found, 0, 1, sheet.ColumnCount)
                Catch ex As Exception

                End Try
                Try
                    Form.Spread.ShowActiveCell(VerticalPosition.Center, HorizontalPosition.Left)
                Catch ex As Exception

                End Try
                Try
                    Form.Spread.Focus()
                Catch ex As Exception

                End Try
            Catch ex As Exception

            End Try
        End Sub
    End Class

    '담당자 순서 정렬
    Friend NotInheritable Class OwnerSortScope
        Public OrderIndex As Dictionary(Of String, Integer)

        Public Sub New(other As OwnerSortScope)
            If other IsNot Nothing Then OrderIndex = other.OrderIndex
        End Sub

        Friend Function CompareByOrder(a As Tuple(Of String, String), b As Tuple(Of String, String)) As Integer
            ' TryGetValue sets its output to 0 when a key is missing, which is why each miss is
            ' set back to 9999 explicitly.
            Dim orderA As Integer = 9999
            Dim orderB As Integer = 9999
            If Not OrderIndex.TryGetValue(a.Item1, orderA) Then orderA = 9999
            If Not OrderIndex.TryGetValue(b.Item1, orderB) Then orderB = 9999
            ' Ordering uses the OrderIndex rank of Item1, and ties fall back to a
            ' culture-sensitive comparison of Item2. For example, with OrderIndex {"A":0},
            ' ("A","z") sorts before ("B","a"), because 0 is less than 9999.
            If Not (orderA = orderB) Then Return orderA.CompareTo(orderB) Else Return String.Compare(a.Item2, b.Item2)
        End Function
    End Class
End Class
End Namespace
