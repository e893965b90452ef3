' Nested helper classes for EduCurriculumEditForm that hold the state a single callback needs:
' timer ticks, background jobs, menu and button clicks, cell painting and list events. Most keep a
' reference back to the form (Owner, or a Context object that reaches it) and act only by calling
' the form's own members, such as FlickerLog, OnSubjectTabClick, isDirty,
' ReloadIfCurrentSubjectFilled and Hide영역팝업. Work done off the UI thread, in AutoFillJob, returns
' through BeginInvoke into ReloadCallbackState. Several helpers come in pairs, a data context plus
' a handler or closer that reads it, so both objects must be filled in before the event they serve
' can fire. Most handlers catch exceptions and discard them, so a failed step leaves the form
' unchanged instead of ending the callback.
Imports System.Text
Imports System.IO
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Forms
    Partial Public Class EduCurriculumEditForm
        Inherits EduXtraForm

        Partial Friend NotInheritable Class AutoNavigationRunner

            ''' <summary>
            ''' Called once per timer tick. It consumes one entry of Messages and advances Index, so
            ''' a script of N commands needs N ticks plus one more to reach the end branch.
            ''' </summary>
            Friend Sub [Step]()
                ' 주기: 다음 명령 1개씩 실행
                If Index >= Messages.Length Then
                    StepTimer.Stop()
                    Form.FlickerLog("=== 자동 몰이 끝 ===")
                    If Environment.GetEnvironmentVariable("EASYEDU_130FLICKERQUIT") = "1" Then
                        Try
                            Form.Close()
                        Catch
                        End Try
                    End If
                Else
                    Dim cmd As String = Messages(Index)
                    ' Index moves forward before the command runs, so a command that fails is not
                    ' retried on the next tick.
                    Index += 1
                    ' Two literal commands switch semesters, a leading "!" toggles the
                    ' compact-view checkbox, and any other text is taken as a subject tab key.
                    If cmd = "1학기" OrElse cmd = "2학기" Then
                        Form.FlickerLog("=== 학기전환 [" & cmd & "] ===")
                        ' 본판 오염: isDirty=True로 남으면 이후 학기전환이 확인창을 띄워 묻힌다(사람은 안 누르면 안 남음).
                        Try
                            Form.isDirty = False
                        Catch
                        End Try
                        Dim btn = If(cmd = "1학기", Form.btn1학기, Form.btn2학기)
                        ' Logs the semester, the button's Tag and Enabled state, and the conflict
                        ' check before the click, so the "전"/"후" log pair shows whether the click
                        ' changed anything.
                        Form.FlickerLog("  전: hakki=" & Form.hakki & " tag=" & btn.Tag & " enabled=" & btn.Enabled & " 충돌=" & Form.HasConflictingInstance(cmd, Form.currentSubject))
                        ' 소스패널 학기버튼 클릭 = PerformClick -> 사람의 클릭과 경로 동일
                        Try
                            btn.PerformClick()
                        Catch ex As Exception
                            Form.FlickerLog("  (학기전환 예외 " & ex.Message & ")")
                        End Try
                        ' 전환이 실제로 안 일어났으면 화면 전환만 직접 수행.
                        If Form.hakki <> cmd Then
                            Form.FlickerLog("  (PerformClick 무반응 → SwitchSemester 직접)")
                            Try
                                Form.SwitchSemester(cmd)
                            Catch ex As Exception
                                Form.FlickerLog("  (직접전환 예외 " & ex.Message & ")")
                            End Try
                        End If
                        Form.FlickerLog("  후: hakki=" & Form.hakki)
                    ElseIf cmd.StartsWith("!") Then
                        Form.FlickerLog("=== 축소보기 토글 ===")
                        Try
                            Form.chk축소.Checked = Not Form.chk축소.Checked
                        Catch
                        End Try
                    Else
                        ' 과목전환: OnSubjectTabClick 핸들러 직접 호출
                        Form.FlickerLog("=== 과목전환 클릭 [" & cmd & "] ===")
                        Try
                            ' The command is used directly as a key into allTabButtons. An unknown
                            ' key is only logged, and the script carries on with the next tick.
                            If Form.allTabButtons IsNot Nothing AndAlso Form.allTabButtons.ContainsKey(cmd) Then
                                Form.OnSubjectTabClick(Form.allTabButtons(cmd), EventArgs.Empty)
                            Else
                                Form.FlickerLog("  (탭 없음 " & cmd & ")")
                            End If
                        Catch ex As Exception
                            Form.FlickerLog("  (클릭 예외 " & ex.Message & ")")
                        End Try
                    End If
                End If
            End Sub
        End Class

        ''' <summary>
        ''' Background job for one grade and category. Key names the entry in the shared
        ''' _autoFillRunning collection, which the job removes when it finishes.
        ''' </summary>
        Friend NotInheritable Class AutoFillJob
            Public Grade As Integer

            Public Category As String

            Public Key As String

            Public Owner As EduCurriculumEditForm

            ''' <summary>
            ''' Runs off the UI thread. It fetches rows from the web, clears its running marker, and
            ''' then hands any non-empty result to the UI thread for a reload.
            ''' </summary>
            Friend Sub FillGradeInBackground()
                Dim reload As New ReloadCallbackState()
                reload.Worker = Me
                reload.Result = Nothing
                Try
                    reload.Result = CurriculumSeedBuilder.AutoFillGradeFromWeb(Grade, Category)
                Catch ex As Exception
                    Debug.WriteLine("최초 자동 채움 실패(무시): " & ex.Message)
                Finally
                    ' This runs in Finally, under the same lock that guards _autoFillRunning, so
                    ' the key is freed whether the fetch succeeded or threw, and a later fill for
                    ' the same key can start.
                    SyncLock _autoFillRunning
                        _autoFillRunning.Remove(Key)
                    End SyncLock
                End Try
                ' 완료 후 현재 보고 있는 과목의 빈 대상행이 채워졌으면 즉시 리로드
                If reload.Result Is Nothing OrElse reload.Result.Count = 0 Then Return
                ' The reload is marshalled to the form's thread with BeginInvoke. It does not
                ' wait, and an exception from BeginInvoke, for example when the form's handle no
                ' longer exists, is dropped.
                Try
                    Owner.BeginInvoke(New VoidAction(AddressOf reload.Apply))
                Catch
                End Try
            End Sub
        End Class

        ''' <summary>
        ''' Carries the fetched (key, subject) pairs to the UI thread. Apply reaches the form
        ''' through Worker.Owner.
        ''' </summary>
        Friend NotInheritable Class ReloadCallbackState
            Public Result As List(Of Tuple(Of String, String))

            Public Worker As AutoFillJob

            Friend Sub Apply()
                Worker.Owner.ReloadIfCurrentSubjectFilled(Result)
            End Sub
        End Class

        ''' <summary>
        ''' Predicate object for (key, subject) tuples against the form's current subject.
        ''' </summary>
        Friend NotInheritable Class SubjectFilter
            Public TargetKey As String

            Public Owner As EduCurriculumEditForm

            ''' <summary>
            ''' Item1 must equal TargetKey. Item2 must match currentSubject unless the current
            ''' subject is "종" or "학", which accept any subject. With TargetKey "A" and current
            ''' subject "국", ("A","국") matches and ("A","수") does not, but both match when the
            ''' current subject is "학".
            ''' </summary>
            Friend Function Matches(ByVal t As Tuple(Of String, String)) As Boolean
                Return t.Item1 = TargetKey AndAlso (t.Item2 = Owner.currentSubject OrElse Owner.currentSubject = "종" OrElse Owner.currentSubject = "학")
            End Function
        End Class

        ''' <summary>
        ''' Moves subject buttons out of the form's buttonPanel and either into TabPanel as visible
        ''' tabs or into HiddenControls, which feeds the overflow menu.
        ''' </summary>
        Friend NotInheritable Class SubjectTabLayout
            Public TabPanel As System.Windows.Forms.FlowLayoutPanel

            Public HiddenControls As System.Collections.Generic.List(Of System.Windows.Forms.Control)

            Public MenuButton As DevExpress.XtraEditors.SimpleButton

            Public Owner As EduCurriculumEditForm

            ''' <summary>
            ''' The copy constructor copies the panel, the hidden-control list reference and the
            ''' menu button, but not Owner, so Owner has to be assigned before AddTab, HideTab or
            ''' the menu is used.
            ''' </summary>
            Public Sub New(ByVal other As SubjectTabLayout)
                If other IsNot Nothing Then
                    Me.TabPanel = other.TabPanel
                    Me.HiddenControls = other.HiddenControls
                    Me.MenuButton = other.MenuButton
                End If
            End Sub

            ''' <summary>
            ''' Takes the control out of buttonPanel and gives it a fixed 32px height with 3px side
            ''' margins, so tabs in the flow panel line up with one another.
            ''' </summary>
            Friend Sub AddTab(ByVal b As Control, ByVal wid As Integer)
                Owner.buttonPanel.Controls.Remove(b)
                b.Width = wid
                b.Height = 32
                b.Margin = New Padding(3, 0, 3, 0)
                Me.TabPanel.Controls.Add(b)
            End Sub

            ''' <summary>
            ''' A 1px-wide, 26px-high coloured panel used as a vertical divider between tab groups.
            ''' Its top margin of 3 plus its height fits inside the 32px tab height.
            ''' </summary>
            Friend Sub AddSeparator()
                Dim s As New Panel With {
                    .Width = 1, .Height = 26,
                    .BackColor = Color.FromArgb(205, 214, 224),
                    .Margin = New Padding(7, 3, 7, 0)
                }
                Me.TabPanel.Controls.Add(s)
            End Sub

            ''' <summary>
            ''' A hidden button stays alive in HiddenControls and is not added to TabPanel, so it
            ''' can only be reached through the overflow menu.
            ''' </summary>
            Friend Sub HideTab(ByVal b As Control, ByVal h As Integer, ByVal gapTop As Integer)
                Owner.buttonPanel.Controls.Remove(b)
                b.Visible = False
                Me.HiddenControls.Add(b)
            End Sub

            Friend Sub OnMenuButtonClick(ByVal sender As Object, ByVal e As EventArgs)
                ShowOverflowMenu()
            End Sub

            ''' <summary>
            ''' Builds a fresh context menu on every call: one item per hidden tab, then a separator
            ''' and the time-allocation settings item. It shows the menu just under MenuButton's
            ''' bottom-left corner.
            ''' </summary>
            Friend Sub ShowOverflowMenu()
                Try
                    Dim cm As New ContextMenuStrip
                    Dim menuFont As New Font("맑은 고딕", 10)
                    cm.Font = menuFont
                    ' The menu and its font are disposed through BeginInvoke, so disposal runs
                    ' after the Closed event has returned rather than inside the menu's own event.
                    AddHandler cm.Closed, Sub(s As Object, e As ToolStripDropDownClosedEventArgs)
                                              Owner.BeginInvoke(New MethodInvoker(Sub()
                                                                                      cm.Dispose()
                                                                                      menuFont.Dispose()
                                                                                  End Sub))
                                          End Sub
                    ' A new handler is created on every pass, so each menu item's Click is bound
                    ' to its own Tab. The copy of the previous handler's Tab is overwritten
                    ' straight away.
                    Dim handler As TabMenuItemHandler = Nothing
                    For Each btn As Control In Me.HiddenControls
                        handler = New TabMenuItemHandler(handler)
                        handler.Layout = Me
                        handler.Tab = btn
                        If handler.Tab Is Nothing Then Continue For
                        ' "&" is doubled so a tab title containing an ampersand shows literally
                        ' instead of becoming a mnemonic underline.
                        Dim nm As String = handler.Tab.Text.Replace("&", "&&")
                        Dim mi As New ToolStripMenuItem("  " & nm)
                        AddHandler mi.Click, AddressOf handler.OnItemClick
                        cm.Items.Add(mi)
                    Next
                    cm.Items.Add(New ToolStripSeparator())
                    Dim defMi As New ToolStripMenuItem("  시간배당 기본설정…") With {.ForeColor = Color.FromArgb(30, 80, 160)}
                    AddHandler defMi.Click, AddressOf Owner.HandleGradePromiseClick
                    cm.Items.Add(defMi)
                    If cm.Items.Count = 0 Then Return
                    ' The point is relative to MenuButton, so (0, Height) puts the menu's top-left
                    ' corner at the button's lower-left edge.
                    cm.Show(Me.MenuButton, New Point(0, Me.MenuButton.Height))
                Catch
                End Try
            End Sub

        End Class

        ''' <summary>
        ''' Links one overflow-menu item to the hidden tab control it stands for.
        ''' </summary>
        Friend NotInheritable Class TabMenuItemHandler
            Public Tab As Control

            Public Layout As SubjectTabLayout

            Public Sub New(ByVal other As TabMenuItemHandler)
                If other IsNot Nothing Then
                    Me.Tab = other.Tab
                End If
            End Sub

            Friend Sub OnItemClick(ByVal sender As Object, ByVal e As EventArgs)
                ActivateTab()
            End Sub

            ''' <summary>
            ''' InvokeOnClick raises the tab control's Click event through the form, so a choice
            ''' from the menu follows the same handler as clicking the tab itself.
            ''' </summary>
            Friend Sub ActivateTab()
                Me.Layout.Owner.InvokeOnClick(Me.Tab, EventArgs.Empty)
            End Sub
        End Class

        ''' <summary>
        ''' One-shot delay: on its first tick the timer is stopped and disposed, and then the bottom
        ''' bar is moved.
        ''' </summary>
        Friend NotInheritable Class BottomBarDelayedMover
            Public DelayTimer As System.Windows.Forms.Timer

            Public Owner As EduCurriculumEditForm

            Friend Sub OnTick(ByVal sender As Object, ByVal e As EventArgs)
                MoveBar()
            End Sub

            ''' <summary>
            ''' The timer is stopped and disposed before the move, so it cannot fire again even if
            ''' MoveBottomBarToFoot throws. Errors from the move are ignored.
            ''' </summary>
            Friend Sub MoveBar()
                DelayTimer.Stop()
                DelayTimer.Dispose()
                Try
                    Owner.MoveBottomBarToFoot()
                Catch
                End Try
            End Sub
        End Class

        ''' <summary>
        ''' Sorts sheet rows into two groups by matching each row's time token against two key sets.
        ''' </summary>
        Friend NotInheritable Class RowGroupFinder
            Public ScheduledKeys As System.Collections.Generic.HashSet(Of String)

            Public ExistingKeys As System.Collections.Generic.HashSet(Of String)

            Public Sheet As FarPoint.Win.Spread.SheetView

            Public Owner As EduCurriculumEditForm

            Public Sub New(ByVal other As RowGroupFinder)
                If other IsNot Nothing Then
                    Me.ScheduledKeys = other.ScheduledKeys
                    Me.ExistingKeys = other.ExistingKeys
                    Me.Sheet = other.Sheet
                End If
            End Sub

            ''' <summary>
            ''' Returns (active rows, carried rows). Row 0 is skipped. A row is counted only when
            ''' its header gives a two-part "x|n" key and 시각열쇠 returns a non-empty token. A sheet
            ''' with one row or none returns two empty lists.
            ''' </summary>
            Friend Function FindRowsByKey(ByVal sh As FarPoint.Win.Spread.SheetView) As (List(Of Integer), List(Of Integer))
                Dim act As New List(Of Integer)
                Dim carry As New List(Of Integer)
                ' 행 o의 진도가 본행이면 활성, 이월행이면 이월 — 그 외는 제외.
                Dim lastRow As Integer = sh.RowCount - 1
                For o As Integer = 1 To lastRow
                    Dim dkey As String = Owner.RowHeaderToDateKey(sh, o)
                    If dkey = "" Then Continue For
                    Dim dateParts As String() = dkey.Split("|"c)
                    If dateParts.Length <> 2 Then Continue For
                    ' The second part goes through Val and then CInt, so non-numeric text becomes
                    ' 0 instead of throwing.
                    Dim skToken As String = Owner.시각열쇠(dateParts(0), CInt(Val(dateParts(1))))
                    If skToken = "" Then Continue For
                    ' ScheduledKeys is checked first. A token found in both sets makes the row
                    ' active, never carried.
                    If Me.ScheduledKeys.Contains(skToken) Then
                        act.Add(o)
                    ElseIf Me.ExistingKeys.Contains(skToken) Then
                        carry.Add(o)
                    End If
                Next
                Return (act, carry)
            End Function

            ''' <summary>
            ''' Any index at or past RowCount counts as a separator, so a loop that walks forward
            ''' until it finds a separator stops at the end of the sheet.
            ''' </summary>
            Friend Function IsSeparatorRow(ByVal r As Integer) As Boolean
                Return r >= Sheet.RowCount OrElse Owner.줄지문(Sheet, r) = "[||]"
            End Function

        End Class

        ''' <summary>
        ''' Counts passes and failures of value checks and writes one line per check to Log. The
        ''' copy constructor shares the same StringBuilder rather than copying its text.
        ''' </summary>
        Friend NotInheritable Class CheckResultLogger
            Public PassCount As Integer

            Public FailCount As Integer

            Public Log As System.Text.StringBuilder

            Public Sub New(ByVal other As CheckResultLogger)
                If other IsNot Nothing Then
                    Me.PassCount = other.PassCount
                    Me.FailCount = other.FailCount
                    Me.Log = other.Log
                End If
            End Sub

            ''' <summary>
            ''' Values are compared by their ToString text, so Check("n", 3, "3") passes. Nothing is
            ''' treated as "", which makes Nothing and "" equal.
            ''' </summary>
            Friend Sub Check(ByVal label As String, ByVal got As Object, ByVal want As Object)
                Dim g As String = If(got Is Nothing, "", got.ToString())
                Dim w As String = If(want Is Nothing, "", want.ToString())
                If g = w Then Me.PassCount += 1 Else Me.FailCount += 1
                Me.Log.AppendLine("  " & If(g = w, "OK  ", "실패") & " " & label & ": 나온값=" & g & " 바란값=" & w)
            End Sub

        End Class

        ''' <summary>
        ''' Context for the area-value popup: the sheet and the target cell the chosen value is
        ''' written to. The copy constructor copies only Sheet.
        ''' </summary>
        Friend NotInheritable Class AreaPopupState
            Public Sheet As FarPoint.Win.Spread.SheetView

            Public Target As EduCurriculumEditForm.AreaCellRef

            Public Sub New(ByVal other As AreaPopupState)
                If other IsNot Nothing Then
                    Me.Sheet = other.Sheet
                End If
            End Sub

        End Class

        ''' <summary>
        ''' Row and column of a target cell, plus the form that owns it. The copy constructor copies
        ''' the coordinates but not Owner.
        ''' </summary>
        Friend NotInheritable Class AreaCellRef
            Public Row As Integer

            Public Column As Integer

            Public Owner As EduCurriculumEditForm

            Public Sub New(ByVal other As AreaCellRef)
                If other IsNot Nothing Then
                    Me.Row = other.Row
                    Me.Column = other.Column
                End If
            End Sub

        End Class

        ''' <summary>
        ''' State for one popup button: the value it writes and the popup context that says where to
        ''' write it.
        ''' </summary>
        Friend NotInheritable Class AreaButtonState
            Public Value As String

            Public Context As EduCurriculumEditForm.AreaPopupState

            Public Sub New(ByVal other As AreaButtonState)
                If other IsNot Nothing Then
                    Me.Value = other.Value
                End If
            End Sub

            Friend Sub OnClick(ByVal sender As Object, ByVal e As EventArgs)
                ApplyValue()
            End Sub

            ''' <summary>
            ''' Writes Value into the target cell and marks the form dirty. The literal "(지우기)"
            ''' writes an empty string, clearing the cell.
            ''' </summary>
            Friend Sub ApplyValue()
                Try
                    Context.Sheet.Cells(Context.Target.Row, Context.Target.Column).Value = If(Value = "(지우기)", "", Value)
                    Context.Target.Owner.isDirty = True
                Catch
                End Try
                ' This is outside the Try, so the popup closes even when writing the cell failed.
                Context.Target.Owner.Hide영역팝업()
            End Sub
        End Class

        ''' <summary>
        ''' Reads a grade's curriculum hour data in the background and records how long the read
        ''' took.
        ''' </summary>
        Friend NotInheritable Class CurriculumPrefetcher
            Public Grade As Integer

            Public Filter As String

            Friend Sub Prefetch()
                Try
                    Dim sw As Stopwatch = Stopwatch.StartNew()
                    ' The returned rows are discarded. Only the call and its duration matter here,
                    ' with fixed "전체" and "" arguments and the stored Filter.
                    CurriculumSeedBuilder.GetCurri2ChasiRows(Grade, "전체", "", Filter)
                    sw.Stop()
                    ' Appends one timestamped line per call to 130perf.log in the application
                    ' folder. A failure to write the log is swallowed along with any error from
                    ' the read.
                    File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "130perf.log"), DateTime.Now.ToString("HH:mm:ss ") & Grade & "학년 시수자료 미리읽기 " & sw.ElapsedMilliseconds & "ms" & Environment.NewLine, Encoding.UTF8)
                Catch
                End Try
            End Sub
        End Class

        ''' <summary>
        ''' Formats "key=count" entries from a shared count dictionary.
        ''' </summary>
        Friend NotInheritable Class KeyValueFormatter
            Public Counts As System.Collections.Generic.Dictionary(Of String, Integer)

            Public Sub New(ByVal other As KeyValueFormatter)
                If other IsNot Nothing Then
                    Me.Counts = other.Counts
                End If
            End Sub

            ''' <summary>
            ''' With Counts("국어") = 3 this returns "국어=3". A key that is missing from Counts throws
            ''' KeyNotFoundException.
            ''' </summary>
            Friend Function FormatEntry(ByVal c As String) As String
                Return c & "=" & Counts(c)
            End Function

        End Class

        ''' <summary>
        ''' Tests whether any string in an array contains Keyword.
        ''' </summary>
        Friend NotInheritable Class SummaryMarker
            Public Keyword As String

            Public TextPredicate As Func(Of String, Boolean)

            Public RowPredicate As Func(Of String(), Boolean)

            Public TextPredicateCache As Func(Of String, Boolean)

            Public RowPredicateCache As Func(Of String(), Boolean)

            Public Sub New(ByVal other As SummaryMarker)
                If other IsNot Nothing Then
                    Me.Keyword = other.Keyword
                End If
            End Sub

            ''' <summary>
            ''' The predicate is built on first use and kept in TextPredicate. It reads Keyword
            ''' through Me at each call, so a later change to Keyword still takes effect. Nothing
            ''' entries are treated as "".
            ''' </summary>
            Friend Function MatchAny(ByVal x As String()) As Boolean
                If TextPredicate Is Nothing Then
                    TextPredicate = Function(v As String) If(v, "").Contains(Keyword)
                End If
                Return x.Any(TextPredicate)
            End Function

            ''' <summary>
            ''' Same test as MatchAny, but it keeps its own lambda in TextPredicateCache, so the two
            ''' methods never share a delegate.
            ''' </summary>
            Friend Function MatchAnyCached(ByVal x As String()) As Boolean
                If TextPredicateCache Is Nothing Then
                    TextPredicateCache = Function(v As String) If(v, "").Contains(Keyword)
                End If
                Return x.Any(TextPredicateCache)
            End Function

        End Class

        ''' <summary>
        ''' Holds the formatter used to turn grid cell values into key parts.
        ''' </summary>
        Friend NotInheritable Class GridLoadContext
            Public Formatter As ObjectFunc(Of Object, String)

            Public Sub New(ByVal other As GridLoadContext)
                If other IsNot Nothing Then
                    Me.Formatter = other.Formatter
                End If
            End Sub

            ''' <summary>
            ''' Joins five columns with "|". 교과코드 and 학기 are only trimmed, while the other three
            ''' pass through Formatter. With code " K1 " and semester "1", the key begins "K1|1|".
            ''' </summary>
            Friend Function BuildKey(ByVal r As System.Data.DataRow) As String
                Return r("교과코드").ToString().Trim() & "|" & r("학기").ToString().Trim() & "|" & Formatter.Invoke(r("단원명")) & "|" & Formatter.Invoke(r("차시")) & "|" & Formatter.Invoke(r("학습주제"))
            End Function

        End Class

        ''' <summary>
        ''' Loads a chosen publisher's original curriculum into the form's grid from the source
        ''' dialog.
        ''' </summary>
        Friend NotInheritable Class SourceLoader
            Public SourceList As System.Windows.Forms.ListBox

            Public Context As EduCurriculumEditForm.DialogCloser

            Public Sub New(ByVal other As SourceLoader)
                If other IsNot Nothing Then
                    Me.SourceList = other.SourceList
                End If
            End Sub

            Friend Sub OnLoadClick(ByVal sender As Object, ByVal e As EventArgs)
                LoadSource()
            End Sub

            ''' <summary>
            ''' SelectedIndex is used directly as a row index into SourceTable, so the list order
            ''' must match the table's row order.
            ''' </summary>
            Friend Sub LoadSource()
                If Me.SourceList.SelectedIndex < 0 Then Exit Sub
                Dim selPub As String = Me.Context.Data.SourceTable.Rows(Me.SourceList.SelectedIndex)("출판사").ToString()
                If EduMsg.Show($"'{selPub}' 원본을 불러옵니다.{vbCrLf}현재 데이터가 교체됩니다. 계속하시겠습니까?", "원본 불러오기", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) <> DialogResult.Yes Then Exit Sub
                Try
                    Dim origin As String = EasyEduDb.Get교육과정원본(Me.Context.Data.Owner.thak, Me.Context.Data.Subject, Me.Context.Data.Owner.currentSubject, selPub, Me.Context.Data.Owner.tyear)
                    ' An empty original leaves the grid untouched and the dialog open, after a
                    ' notice.
                    If String.IsNullOrWhiteSpace(origin) Then
                        EduMsg.Show("원본 데이터가 비어있습니다.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    ' The grid is replaced from the JSON, then the form is marked dirty and its
                    ' info panel refreshed. This order makes the panel reflect the new data.
                    Me.Context.Data.Owner.JsonToCurriculumGrid(origin, Nothing, False)
                    Me.Context.Data.Owner.isDirty = True
                    Me.Context.Data.Owner.UpdateInfoPanel()
                    ' For a dialog shown modally, setting DialogResult to OK also closes it,
                    ' before the completion message appears.
                    Me.Context.Dialog.DialogResult = DialogResult.OK
                    EduMsg.Show("원본 불러오기 완료!", "완료", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Catch ex As Exception
                    EduMsg.Show("불러오기 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End Sub

        End Class

        ''' <summary>
        ''' Data for the source dialog: the publisher table, the subject and the owning form. The
        ''' copy constructor copies neither Owner nor any other reference beyond the table and
        ''' subject.
        ''' </summary>
        Friend NotInheritable Class CurriculumSourceContext
            Public SourceTable As System.Data.DataTable

            Public Subject As System.String

            Public Owner As EduCurriculumEditForm

            Public Sub New(ByVal other As CurriculumSourceContext)
                If other IsNot Nothing Then
                    Me.SourceTable = other.SourceTable
                    Me.Subject = other.Subject
                End If
            End Sub
        End Class

        ''' <summary>
        ''' Pairs the source dialog with its data context. SourceLoader reaches the form through
        ''' Data.Owner.
        ''' </summary>
        Friend NotInheritable Class DialogCloser
            Public Dialog As System.Windows.Forms.Form

            Public Data As EduCurriculumEditForm.CurriculumSourceContext

            Public Sub New(ByVal other As DialogCloser)
                If other IsNot Nothing Then
                    Me.Dialog = other.Dialog
                End If
            End Sub

            Friend Sub OnCloseClick(ByVal sender As Object, ByVal e As EventArgs)
                CloseDialog()
            End Sub

            Friend Sub CloseDialog()
                Me.Dialog.Close()
            End Sub
        End Class

        ''' <summary>
        ''' Handles the achievement-standard list in the picker dialog: the info label, the refresh
        ''' callback and applying the chosen row.
        ''' </summary>
        Friend NotInheritable Class LevelPickerHandler
            Public List As System.Windows.Forms.ListBox

            Public InfoLabel As System.Windows.Forms.Label

            Public Refresh As VoidAction

            Public Context As EduCurriculumEditForm.PickerDialogContext

            Public Sub New(ByVal other As LevelPickerHandler)
                If other IsNot Nothing Then
                    Me.List = other.List
                    Me.InfoLabel = other.InfoLabel
                    Me.Refresh = other.Refresh
                End If
            End Sub

            ''' <summary>
            ''' The list index is read as a row index into Context.Data.Rows. With no selection the
            ''' label is cleared.
            ''' </summary>
            Friend Sub UpdateInfo()
                If Me.List.SelectedIndex < 0 Then
                    Me.InfoLabel.Text = "" : Exit Sub
                End If
                Dim row = Me.Context.Data.Rows.Rows(Me.List.SelectedIndex)
                Dim levelA = row("levelA").ToString()
                Me.InfoLabel.Text = If(levelA = "", "", $"성취수준 A(상): {levelA}")
            End Sub

            ''' <summary>
            ''' Selection changes go through the Refresh delegate supplied by the dialog's creator,
            ''' not straight to UpdateInfo.
            ''' </summary>
            Friend Sub OnSelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
                InvokeRefresh()
            End Sub

            Friend Sub InvokeRefresh()
                Me.Refresh.Invoke()
            End Sub

            Friend Sub OnItemDoubleClick(ByVal sender As Object, ByVal e As EventArgs)
                ApplySelection()
            End Sub

            ''' <summary>
            ''' Writes the chosen standard as "[code] statement" into the target cell. A row with
            ''' code "c" and statement "s" becomes "[c] s".
            ''' </summary>
            Friend Sub ApplySelection()
                If Me.List.SelectedIndex < 0 Then Exit Sub
                Dim row = Me.Context.Data.Rows.Rows(Me.List.SelectedIndex)
                Try
                    Me.Context.Data.Sheet.Cells(Me.Context.Data.Row, Me.Context.Data.Column).Value = $"[{row("code").ToString()}] {row("statement").ToString()}"
                Catch
                End Try
                ' Outside the Try: the form is marked dirty and the dialog closes with OK even if
                ' writing the cell threw.
                Me.Context.Data.Owner.isDirty = True
                Me.Context.Dialog.DialogResult = DialogResult.OK
                Me.Context.Dialog.Close()
            End Sub
        End Class

        ''' <summary>
        ''' The achievement rows together with the sheet cell the picked standard is written to, and
        ''' the owning form.
        ''' </summary>
        Friend NotInheritable Class AchievementContext
            Public Rows As System.Data.DataTable

            Public Sheet As FarPoint.Win.Spread.SheetView

            Public Row As Integer

            Public Column As Integer

            Public Owner As EduCurriculumEditForm

            Public Sub New(ByVal other As AchievementContext)
                If other IsNot Nothing Then
                    Me.Rows = other.Rows
                    Me.Sheet = other.Sheet
                    Me.Row = other.Row
                    Me.Column = other.Column
                End If
            End Sub
        End Class

        ''' <summary>
        ''' Pairs the picker dialog with its achievement context. LevelPickerHandler reads both
        ''' Dialog and Data through it.
        ''' </summary>
        Friend NotInheritable Class PickerDialogContext
            Public Dialog As System.Windows.Forms.Form

            Public Data As EduCurriculumEditForm.AchievementContext

            Public Sub New(ByVal other As PickerDialogContext)
                If other IsNot Nothing Then
                    Me.Dialog = other.Dialog
                End If
            End Sub

            Friend Sub OnCloseClick(ByVal sender As Object, ByVal e As EventArgs)
                CloseDialog()
            End Sub

            Friend Sub CloseDialog()
                Me.Dialog.Close()
            End Sub
        End Class

        ''' <summary>
        ''' State for choosing rows from Rows while excluding topics that are already present.
        ''' </summary>
        Friend NotInheritable Class PyeongseongContext
            Public ExcludedTopics As HashSet(Of String)

            Public Rows As DataTable

            Public RowIndex As Integer

            Public Sheet As FarPoint.Win.Spread.SheetView

            Public SourceColumn As Integer

            Public TopicColumn As Integer

            Public TargetRow As Integer

            Public Owner As EduCurriculumEditForm

            Public Sub New(ByVal other As PyeongseongContext)
                If other IsNot Nothing Then
                    Me.ExcludedTopics = other.ExcludedTopics
                    Me.Rows = other.Rows
                    Me.RowIndex = other.RowIndex
                    Me.Sheet = other.Sheet
                    Me.SourceColumn = other.SourceColumn
                    Me.TopicColumn = other.TopicColumn
                    Me.TargetRow = other.TargetRow
                End If
            End Sub

            ''' <summary>
            ''' The topic passes through NormTopic before the lookup, so ExcludedTopics must hold
            ''' normalized values for the exclusion to match.
            ''' </summary>
            Friend Function IsNotExcluded(ByVal x As DataRow) As Boolean
                Return Not ExcludedTopics.Contains(NormTopic(x("topic").ToString()))
            End Function
        End Class


        Partial Friend NotInheritable Class BarPainter
            ''' <summary>
            ''' Paints horizontal bars in a DataGridView's first column, scaled against MaxSchools.
            ''' </summary>
            Public MaxSchools As System.Int32

            Public Grid As System.Windows.Forms.DataGridView

            Public Context As EduCurriculumEditForm.PyeongseongDialogCloser

            Public Sub New(ByVal other As BarPainter)
                If other IsNot Nothing Then
                    Me.MaxSchools = other.MaxSchools
                    Me.Grid = other.Grid
                End If
            End Sub

            ''' <summary>
            ''' Runs for every cell paint, but draws only in column 0 of rows that exist in the row
            ''' table reached through Context.Context.Rows.
            ''' </summary>
            Friend Sub PaintBar(ByVal gs As Object, ByVal ge As DataGridViewCellPaintingEventArgs)
                If ge.RowIndex < 0 OrElse ge.ColumnIndex <> 0 Then Exit Sub
                If ge.RowIndex >= Me.Context.Context.Rows.Rows.Count Then Exit Sub
                Try
                    Dim schools As Integer = 0
                    ' A "schools" value that cannot be parsed counts as 0, which still draws the
                    ' minimum bar.
                    Integer.TryParse(Me.Context.Context.Rows.Rows(ge.RowIndex)("schools").ToString(), schools)
                    ge.PaintBackground(ge.CellBounds, True)
                    Dim maxW As Integer = ge.CellBounds.Width - 16
                    ' There is an 8px inset on each side. The width is proportional and at least
                    ' 4px, and the division yields a Double. For a 216px cell, maxW = 200, so 5 of
                    ' MaxSchools 10 gives 100px.
                    Dim barW As Integer = CInt(Math.Max(4, maxW * (schools / Me.MaxSchools)))
                    Dim barR As New Rectangle(ge.CellBounds.X + 8, ge.CellBounds.Y + 8, barW, ge.CellBounds.Height - 16)
                    Using br As New SolidBrush(Color.FromArgb(150, 47, 111, 180))
                        ge.Graphics.FillRectangle(br, barR)
                    End Using
                    ' Handled = True stops the grid's default painting, so column 0 shows only the
                    ' background and the bar.
                    ge.Handled = True
                Catch
                End Try
            End Sub

            ''' <summary>
            ''' Paint-request events are forwarded to ApplyRowToGrid.
            ''' </summary>
            Friend Sub RequestPaint(ByVal sender As Object, ByVal e As EventArgs)
                ApplyRowToGrid()
            End Sub
        End Class

    End Class
End Namespace
