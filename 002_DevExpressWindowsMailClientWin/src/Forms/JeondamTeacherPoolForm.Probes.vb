' Drives the teacher pool form through automated check and screenshot runs, and paints a
' save-history list of who saved and when. Each probe class holds a timer and a PoolContext. The
' context's Host is the form, and its Mode picks the behaviour. A tick handler stops its timer
' first so the run happens once, then drives the grid or a dialog and writes a log or a PNG into
' Application.StartupPath. Most runs end with Environment.Exit(0), while the cell-edit probe
' closes the form instead. AIPickCapture hands the dialog steps to an AIPickSession, which
' advances them on its own timer while ShowDialog blocks.
Imports System.IO
Imports System.Drawing.Imaging
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam

Namespace Forms

    Partial Public Class JeondamTeacherPoolForm
        Inherits EduXtraForm

        '========================================================================
        '  저장 이력 목록 그리기 (누가 / 언제)
        '========================================================================
        Partial Friend NotInheritable Class RowPainter
            ''' <summary>
            ''' Each entry is "who|when", split on '|'. The entry at index 0 is drawn highlighted as
            ''' the latest save. Items must be set before painting, because Count is read
            ''' unconditionally.
            ''' </summary>
            Public Items As List(Of String)

            ''' <summary>
            ''' Draws a 28-pixel header band 464 wide, then one 34-pixel row per item starting at
            ''' y=28. For example, item 2 has top 28+2*34 = 96, and its text is drawn at y=104.
            ''' </summary>
            Friend Sub Paint(sender As Object, e As PaintEventArgs)
                Dim gr As Graphics = e.Graphics
                gr.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
                Using headerFont As New Font("맑은 고딕", 9.5F, FontStyle.Bold)
                    Using bodyFont As New Font("맑은 고딕", 10.0F)
                        Using boldFont As New Font("맑은 고딕", 10.0F, FontStyle.Bold)
                            Using whiteBrush As New SolidBrush(Color.White)
                                Using textBrush As New SolidBrush(Color.FromArgb(50, 62, 74))
                                    Using grayBrush As New SolidBrush(Color.FromArgb(130, 142, 154))
                                        Using headerBrush As New SolidBrush(Color.FromArgb(47, 111, 180))
                                            Using linePen As New Pen(Color.FromArgb(228, 236, 244))
                                                gr.FillRectangle(headerBrush, 0, 0, 464, 28)
                                                gr.DrawString("누가", headerFont, whiteBrush, 14.0F, 6.0F)
                                                gr.DrawString("언제", headerFont, whiteBrush, 240.0F, 6.0F)
                                                ' With no items, only the header and a gray
                                                ' placeholder are drawn, and no row lines appear.
                                                If Items.Count = 0 Then
                                                    gr.DrawString("아직 저장한 적이 없습니다.", bodyFont, grayBrush, 14.0F, 44.0F)
                                                    Return
                                                End If
                                                For idx As Integer = 0 To Items.Count - 1
                                                    ' An entry without '|' gives a name and an empty
                                                    ' time. Fields after the second are ignored.
                                                    Dim parts As String() = Items(idx).Split("|"c)
                                                    Dim who As String = If(parts.Length > 0, parts(0), "")
                                                    Dim whenText As String = If(parts.Length > 1, parts(1), "")
                                                    Dim top As Integer = 28 + idx * 34
                                                    ' The first row gets a light fill, bold fonts for
                                                    ' both columns, and a green tag at x=400.
                                                    If idx = 0 Then
                                                        Using rowBrush As New SolidBrush(Color.FromArgb(244, 249, 254))
                                                            gr.FillRectangle(rowBrush, 0, top, 464, 34)
                                                        End Using
                                                    End If
                                                    ' The separator sits on the bottom edge of each
                                                    ' 34-pixel row.
                                                    gr.DrawLine(linePen, 0, top + 34, 464, top + 34)
                                                    gr.DrawString(who, If(idx = 0, boldFont, bodyFont), textBrush, 14.0F, top + 8)
                                                    gr.DrawString(whenText, If(idx = 0, boldFont, bodyFont), textBrush, 240.0F, top + 8)
                                                    If idx = 0 Then
                                                        Using lastBrush As New SolidBrush(Color.FromArgb(21, 115, 71))
                                                            gr.DrawString("마지막", headerFont, lastBrush, 400.0F, top + 9)
                                                        End Using
                                                    End If
                                                Next
                                            End Using
                                        End Using
                                    End Using
                                End Using
                            End Using
                        End Using
                    End Using
                End Using
            End Sub
        End Class

        '========================================================================
        '  비교과 칸 편집 검증 (bgedit.log 에 기록)
        '========================================================================
        Friend NotInheritable Class CellEditProbe
            ''' <summary>
            ''' Must be assigned before the tick fires, since RunProbe stops it first.
            ''' </summary>
            Public ProbeTimer As System.Windows.Forms.Timer
            Public Context As PoolContext

            ''' <summary>
            ''' Copies only the timer, so Context has to be assigned separately after construction.
            ''' </summary>
            Public Sub New(other As CellEditProbe)
                If other IsNot Nothing Then ProbeTimer = other.ProbeTimer
            End Sub

            Friend Sub OnTick(sender As Object, e As EventArgs)
                RunProbe()
            End Sub

            ''' <summary>
            ''' For the non-curricular rows at offsets 0 and 5, in the first class column of grade
            ''' 1, this types "3" into the cell editor and commits. It then redraws totals and the
            ''' summary, and clears the cell again. After each step it records cell text, the
            ''' in-memory value from _비교과sisu, the 고침 set and the status label.
            ''' </summary>
            Friend Sub RunProbe()
                ' Stopping first keeps the probe from running again on the next tick while it
                ' pumps messages.
                ProbeTimer.Stop()
                Dim report As New System.Text.StringBuilder()
                Try
                    Dim sheet As FarPoint.Win.Spread.SheetView = Context.Host.fpTeacher.ActiveSheet
                    Dim classes As Dictionary(Of Integer, List(Of Integer)) = JeondamAllocSync.반목록읽기(Context.Host.sido, Context.Host.schoolFull)
                    Dim targets As Integer() = {0, 5}
                    For Each bgIndex As Integer In targets
                        Dim row As Integer = Context.Host.ROW_BG_FIRST + bgIndex
                        ' Needs grade 1 present in the class map with at least one class.
                        ' Otherwise the lookup throws, and the error lands in the report.
                        Dim col As Integer = Context.Host.학년반열(1, classes(1)(0))
                        Dim num As Integer = Context.Host.BG번호(bgIndex)
                        report.AppendLine("── bi=" & bgIndex & " (" & Context.Host.BG갈래(bgIndex) & " num=" & num & ") row=" & row & " visible=" & sheet.Rows(row).Visible & " col=" & col)
                        ' "(없음)" is logged when _비교과sisu has no entry for this number.
                        report.AppendLine("   before: cell=[" & sheet.Cells(row, col).Text & "] locked=" & sheet.Cells(row, col).Locked & " mem=[" & If(Context.Host._비교과sisu.ContainsKey(num), Context.Host._비교과sisu(num)(0), "(없음)") & "]")
                        sheet.SetActiveCell(row, col)
                        Context.Host.fpTeacher.EditMode = True
                        ' Pumping messages lets the grid create its editor before EditingControl
                        ' is read.
                        Application.DoEvents()
                        Dim editor As Object = Context.Host.fpTeacher.EditingControl
                        report.AppendLine("   editing=" & (editor IsNot Nothing) & " editMode=" & Context.Host.fpTeacher.EditMode)
                        ' The editor is typed Object, so the Text assignment is late bound. If no
                        ' editor appeared, nothing is typed, and the report shows editing=False.
                        If editor IsNot Nothing Then editor.Text = "3"
                        ' Leaving edit mode is what commits the typed text, so the "after commit"
                        ' values show what the grid's edit handling did with it.
                        Context.Host.fpTeacher.EditMode = False
                        Application.DoEvents()
                        report.AppendLine("   after commit: cell=[" & sheet.Cells(row, col).Text & "] mem=[" & If(Context.Host._비교과sisu.ContainsKey(num), Context.Host._비교과sisu(num)(0), "(없음)") & "] 고침=[" & String.Join(",", Context.Host._비교과고침) & "] 상태줄=[" & Context.Host.lblStatus.Text & "]")
                        ' The redraw checks whether the committed value survives a rebuild of
                        ' totals and the summary.
                        Context.Host.비교과합계다시그리기()
                        Context.Host.아래요약채우기()
                        Application.DoEvents()
                        report.AppendLine("   after redraw: cell=[" & sheet.Cells(row, col).Text & "]")
                        sheet.SetActiveCell(row, col)
                        Context.Host.fpTeacher.EditMode = True
                        Application.DoEvents()
                        editor = Context.Host.fpTeacher.EditingControl
                        ' Committing an empty string checks that clearing removes the value from
                        ' memory as well as from the cell.
                        If editor IsNot Nothing Then editor.Text = ""
                        Context.Host.fpTeacher.EditMode = False
                        Application.DoEvents()
                        report.AppendLine("   after clear: cell=[" & sheet.Cells(row, col).Text & "] mem=[" & If(Context.Host._비교과sisu.ContainsKey(num), Context.Host._비교과sisu(num)(0), "(없음)") & "]")
                    Next
                Catch ex As Exception
                    ' The report is still written after an error, with everything gathered up to
                    ' that point.
                    report.AppendLine("오류: " & ex.ToString())
                End Try
                Try
                    ' Write failures are ignored, so a missing or read-only startup folder does
                    ' not stop the form from closing.
                    File.WriteAllText(Path.Combine(Application.StartupPath, "bgedit.log"), report.ToString(), System.Text.Encoding.UTF8)
                Catch ex As Exception
                End Try
                ' The 고침 collection is emptied before Close, so edits made by the probe are no
                ' longer listed there when the form closes.
                Context.Host._비교과고침.Clear()
                Try
                    Context.Host.Close()
                Catch ex As Exception
                End Try
            End Sub
        End Class

        '========================================================================
        '  특별실 자동제안 검증
        '========================================================================
        Friend NotInheritable Class RoomCheck
            Public RoomTimer As System.Windows.Forms.Timer
            Public Context As PoolContext

            Public Sub New(other As RoomCheck)
                If other IsNot Nothing Then RoomTimer = other.RoomTimer
            End Sub

            Friend Sub OnTick(sender As Object, e As EventArgs)
                RunRoomCheck()
            End Sub

            ''' <summary>
            ''' Clears _방배정 and the room column of four rows per slot, then logs each room's
            ''' concurrent capacity. It runs 특별실자동제안 and logs every assignment it produced. Exit
            ''' sits outside the Try, so the process ends with code 0 after success or failure.
            ''' </summary>
            Friend Sub RunRoomCheck()
                RoomTimer.Stop()
                Try
                    Dim sheet As FarPoint.Win.Spread.SheetView = Context.Host.fpTeacher.ActiveSheet
                    Context.Host._방배정.Clear()
                    For slot As Integer = 1 To SLOT_COUNT
                        ' Each slot spans four rows, from 슬롯첫행(slot) to 슬롯첫행(slot)+3.
                        For offset As Integer = 0 To 3
                            sheet.Cells(Context.Host.슬롯첫행(slot) + offset, COL_ROOM).Value = ""
                        Next
                    Next
                    Context.Host.줄로그("── 특별실 자동제안 검증 ──")
                    For Each room As String In Context.Host.방목록207()
                        ' Empty room names are skipped. A room with no _방용량 entry is logged with
                        ' capacity 1.
                        If room <> "" Then Context.Host.줄로그("방 " & room & " 동시사용 " & If(Context.Host._방용량.ContainsKey(room), Context.Host._방용량(room), 1))
                    Next
                    Context.Host.특별실자동제안()
                    For Each pair As KeyValuePair(Of String, String) In Context.Host._방배정
                        ' Keys use ChrW(2) as a separator, which is shown as '|' in the log.
                        Context.Host.줄로그("배정 " & pair.Key.Replace(ChrW(2), "|") & " → " & pair.Value)
                    Next
                Catch ex As Exception
                    Context.Host.줄로그("특별실검증 오류: " & ex.Message)
                End Try
                Environment.Exit(0)
            End Sub
        End Class

        '========================================================================
        '  배정 팝업 화면 찍기
        '========================================================================
        Friend NotInheritable Class PopupCapture
            Public Timer As System.Windows.Forms.Timer
            Public Context As PoolContext

            Public Sub New(other As PopupCapture)
                If other IsNot Nothing Then Timer = other.Timer
            End Sub

            Friend Sub OnTick(sender As Object, e As EventArgs)
                CapturePopup()
            End Sub

            ''' <summary>
            ''' Opens the assignment popup for slot 1's first row and pumps messages so it is laid
            ''' out. The window is then rendered through PrintWindow into a bitmap's device context
            ''' and saved as popup207.png.
            ''' </summary>
            Friend Sub CapturePopup()
                Timer.Stop()
                Try
                    Context.Host.Show배정Popup(Context.Host.슬롯첫행(1))
                    Application.DoEvents()
                    ' If the popup was not created or is already disposed, nothing is saved, but
                    ' the process still exits.
                    If Context.Host._popup IsNot Nothing AndAlso Not Context.Host._popup.IsDisposed Then
                        ' Math.Max(1, …) keeps the bitmap size at least 1×1, since a Bitmap cannot
                        ' be created with zero width or height.
                        Using bmp As New Bitmap(Math.Max(1, Context.Host._popup.Width), Math.Max(1, Context.Host._popup.Height))
                            Using gr As Graphics = Graphics.FromImage(bmp)
                                Dim hdc As IntPtr = gr.GetHdc()
                                PrintWindow(Context.Host._popup.Handle, hdc, 2UI)
                                ' The device context is released before the Graphics is disposed
                                ' and the bitmap is saved.
                                gr.ReleaseHdc(hdc)
                            End Using
                            bmp.Save(Path.Combine(Application.StartupPath, "popup207.png"), ImageFormat.Png)
                        End Using
                    End If
                Catch ex As Exception
                    Context.Host.줄로그("팝업찍기 실패: " & ex.Message)
                End Try
                Environment.Exit(0)
            End Sub
        End Class

        '========================================================================
        '  AI 배정 창 화면 찍기
        '========================================================================
        Friend NotInheritable Class AIPickCapture
            ''' <summary>
            ''' Returns a new bitmap of a form. SaveScreenshot disposes it after saving, and the
            ''' session disposes its own captures the same way.
            ''' </summary>
            Public Capturer As FieldFunc(Of Form, Bitmap)
            Public Timer As System.Windows.Forms.Timer
            ''' <summary>
            ''' Takes a form and a file name. SaveScreenshot has the matching shape.
            ''' </summary>
            Public Saver As FieldNameAction(Of Form, String)
            Public Context As PoolContext

            ''' <summary>
            ''' Copies the two delegates and the timer but not Context, which must be assigned
            ''' afterwards.
            ''' </summary>
            Public Sub New(other As AIPickCapture)
                If other IsNot Nothing Then
                    Capturer = other.Capturer
                    Timer = other.Timer
                    Saver = other.Saver
                End If
            End Sub

            Friend Sub SaveScreenshot(f As Form, 이름 As String)
                Using bmp As Bitmap = Capturer.Invoke(f)
                    bmp.Save(Path.Combine(Application.StartupPath, 이름), ImageFormat.Png)
                End Using
            End Sub

            Friend Sub OnTick(sender As Object, e As EventArgs)
                RunAIPick()
            End Sub

            ''' <summary>
            ''' Builds a session over a grid snapshot and opens the AI pick dialog modally. The
            ''' dialog gets a preview callback that draws on the main grid, and a restore callback
            ''' that puts the snapshot back. Ticks from the session's timer advance the dialog.
            ''' After ShowDialog returns, mode 3 saves a host screenshot, and mode 4 applies any
            ''' result, shows the score and saves one.
            ''' </summary>
            Friend Sub RunAIPick()
                Timer.Stop()
                Dim session As AIPickSession = Nothing
                Try
                    ' Passing Nothing gives an empty session, since the copy constructor copies
                    ' nothing then.
                    session = New AIPickSession(session)
                    session.Parent = Me
                    ' The class map is computed once and cached on the host for later runs.
                    If Context.Host._classMapCache Is Nothing Then Context.Host._classMapCache = JeondamHoursCalc.학급수맵()
                    session.Snapshot = Context.Host.SnapshotFromGrid()
                    session.Dialog = New JeondamAIPickForm(session.Snapshot, Context.Host._classMapCache)
                    session.Dialog.본표미리그리기 = Sub(res As List(Of JeondamHoursCalc.TeacherAlloc))
                                                 Context.Host.미리그리기(res)
                                             End Sub
                    session.Dialog.본표복원 = AddressOf session.RestoreGrid
                    session.Applied = False
                    ' The step timer starts only from the dialog's Shown event, so the first step
                    ' runs after the dialog is visible.
                    session.StepTimer = New System.Windows.Forms.Timer() With {.Interval = 900}
                    AddHandler session.Dialog.Shown, AddressOf session.OnShown
                    AddHandler session.StepTimer.Tick, AddressOf session.OnTick
                    session.Dialog.ShowDialog(Context.Host)
                    If Context.Mode = "3" Then
                        Application.DoEvents()
                        Saver.Invoke(Context.Host, "aipick5.png")
                    ElseIf Context.Mode = "4" Then
                        ' With no result teachers, nothing is applied, but aipick4.png is still
                        ' saved.
                        If session.Dialog.결과교사들 IsNot Nothing Then
                            Dim score As Double = Context.Host.ApplyAIResult(session.Dialog.결과교사들, Context.Host._classMapCache)
                            Context.Host.ShowAIDone(score)
                            Application.DoEvents()
                        End If
                        Saver.Invoke(Context.Host, "aipick4.png")
                    End If
                    ' Reached only after the dialog closes. Modes other than 3 and 4 exit earlier
                    ' from inside the session tick.
                    Environment.Exit(0)
                Catch ex As Exception
                    Context.Host.줄로그("aipick 캡처 실패: " & ex.Message)
                    Environment.Exit(0)
                End Try
            End Sub
        End Class

        Friend NotInheritable Class AIPickSession
            Public Snapshot As List(Of JeondamHoursCalc.TeacherAlloc)
            Public StepTimer As System.Windows.Forms.Timer
            Public Applied As Boolean
            Public Dialog As JeondamAIPickForm
            ''' <summary>
            ''' Supplies Context, Capturer and Saver. It is not copied by the constructor, so it
            ''' must be set after construction.
            ''' </summary>
            Public Parent As AIPickCapture

            Public Sub New(other As AIPickSession)
                If other IsNot Nothing Then
                    Snapshot = other.Snapshot
                    StepTimer = other.StepTimer
                    Applied = other.Applied
                    Dialog = other.Dialog
                End If
            End Sub

            Friend Sub RestoreGrid()
                Parent.Context.Host.ApplySnapshotToGrid(Snapshot)
            End Sub

            Friend Sub OnShown(sender As Object, e As EventArgs)
                StartTimer()
            End Sub

            Friend Sub StartTimer()
                StepTimer.Start()
            End Sub

            Friend Sub OnTick(sender As Object, e As EventArgs)
                CheckAndCapture()
            End Sub

            ''' <summary>
            ''' Runs as a small step machine across ticks. In modes 3 and 4, the first tick clicks
            ''' Assign. Later ticks wait for btnEditCond to show, then stop the timer and either
            ''' save a composite and close (mode 3) or click Apply (mode 4), which lets RunAIPick
            ''' continue. In any other mode, the first tick stops, resets in mode 2, saves a dialog
            ''' screenshot and exits.
            ''' </summary>
            Friend Sub CheckAndCapture()
                ' An exception after StepTimer.Stop is logged and the process exits. If one happens
                ' before StepTimer.Stop, the next tick tries again.
                Try
                    If Parent.Context.Mode = "3" OrElse Parent.Context.Mode = "4" Then
                        If Not Applied Then
                            ' Applied is set before the click. If the click throws, the next tick
                            ' does not click again but goes on to wait for btnEditCond.
                            Applied = True
                            Dialog.btnAssign.PerformClick()
                            Return
                        End If
                        ' Ticks keep returning until btnEditCond is visible. Only then is the
                        ' result captured.
                        If Not Dialog.btnEditCond.Visible Then Return
                        StepTimer.Stop()
                        If Parent.Context.Mode = "3" Then
                            Using mainShot As Bitmap = Parent.Capturer.Invoke(Parent.Context.Host)
                                Using dialogShot As Bitmap = Parent.Capturer.Invoke(Dialog)
                                    Using gr As Graphics = Graphics.FromImage(mainShot)
                                        ' Both forms are top-level, so the dialog is placed at its
                                        ' offset from the host. For example, a dialog at Left 500
                                        ' over a host at Left 200 is drawn at x=300.
                                        gr.DrawImage(dialogShot, Dialog.Left - Parent.Context.Host.Left, Dialog.Top - Parent.Context.Host.Top)
                                    End Using
                                    mainShot.Save(Path.Combine(Application.StartupPath, "aipick3.png"), ImageFormat.Png)
                                End Using
                            End Using
                            ' Closing the dialog returns ShowDialog in RunAIPick, which then saves
                            ' aipick5.png.
                            Dialog.btnClose.PerformClick()
                        Else
                            Dialog.btnApply.PerformClick()
                        End If
                        Return
                    End If
                    StepTimer.Stop()
                    If Parent.Context.Mode = "2" Then
                        Dialog.btnReset.PerformClick()
                        Application.DoEvents()
                    End If
                    ' Mode 2 saves aipick2.png after the reset. Any other mode saves aipick.png.
                    Parent.Saver.Invoke(Dialog, If(Parent.Context.Mode = "2", "aipick2.png", "aipick.png"))
                    Environment.Exit(0)
                Catch ex As Exception
                    ' The timer is disabled only after StepTimer.Stop has run, so only failures
                    ' past that point are logged and end the process.
                    If Not StepTimer.Enabled Then
                        Parent.Context.Host.줄로그("aipick 캡처 실패: " & ex.Message)
                        Environment.Exit(0)
                    End If
                End Try
            End Sub
        End Class

        Friend NotInheritable Class PoolContext
            ''' <summary>
            ''' Compared against "2", "3" and "4". Any other value takes the plain screenshot path
            ''' in CheckAndCapture.
            ''' </summary>
            Public Mode As String
            Public Host As JeondamTeacherPoolForm

            ''' <summary>
            ''' Copies only Mode, so Host must be assigned separately.
            ''' </summary>
            Public Sub New(other As PoolContext)
                If other IsNot Nothing Then Mode = other.Mode
            End Sub
        End Class

        Friend NotInheritable Class SlotFilter
            Public Slot As String

            Public Sub New(other As SlotFilter)
                If other IsNot Nothing Then Slot = other.Slot
            End Sub

            Friend Function MatchesSlot(x As JeondamHoursCalc.TeacherAlloc) As Boolean
                ' VB string "=" treats Nothing and "" as equal, so a Nothing Slot matches an empty
                ' x.Slot.
                Return x.Slot = Slot
            End Function
        End Class

        '========================================================================
        '  슬롯별 요약 줄 만들기
        '========================================================================
        Friend NotInheritable Class SummaryBuilder
            Public Sheet As FarPoint.Win.Spread.SheetView
            Public Host As JeondamTeacherPoolForm

            ''' <summary>
            ''' Copies only Sheet, so Host must be assigned before BuildRows.
            ''' </summary>
            Public Sub New(other As SummaryBuilder)
                If other IsNot Nothing Then Sheet = other.Sheet
            End Sub

            ''' <summary>
            ''' For each slot, this reads subject (column 2) and teacher (column 4) from the slot's
            ''' first row, and skips slots where both are empty. Non-empty texts in columns 6–10 are
            ''' joined, each followed by '/'. Checked grade columns from COL_GRADE1 to 18 are
            ''' numbered from 1. For example, checks at COL_GRADE1 and COL_GRADE1+2 give "13", so
            ''' the row ends with 과목[a/b/] 학년[13].
            ''' </summary>
            Friend Function BuildRows() As List(Of String)
                Dim rows As New List(Of String)()
                For slot As Integer = 1 To SLOT_COUNT
                    ' If(value, "") turns empty cells into "" before ToString, so blank cells
                    ' never throw.
                    Dim subject As String = If(Sheet.Cells(Host.슬롯첫행(slot), 2).Value, "").ToString().Trim()
                    Dim teacher As String = If(Sheet.Cells(Host.슬롯첫행(slot), 4).Value, "").ToString()
                    If subject = "" AndAlso teacher = "" Then Continue For
                    Dim subjects As String = ""
                    Dim grades As String
                    For col As Integer = 6 To 10
                        Dim text As String = If(Sheet.Cells(Host.슬롯첫행(slot), col).Value, "").ToString().Trim()
                        If text <> "" Then subjects = subjects & text & "/"
                    Next
                    grades = ""
                    For gradeCol As Integer = COL_GRADE1 To 18
                        If IsChecked(Sheet, Host.슬롯첫행(slot), gradeCol) Then grades &= (gradeCol - COL_GRADE1 + 1).ToString()
                    Next
                    rows.Add(String.Format("{0} {1} {2} 과목[{3}] 학년[{4}]", SlotName(slot - 1), subject, teacher, subjects, grades))
                Next
                Return rows
            End Function
        End Class

        Friend NotInheritable Class CountLookup
            Public Counts As Dictionary(Of String, Integer)
            Public Lookup As Func(Of String, Integer)

            Public Sub New(other As CountLookup)
                If other IsNot Nothing Then Counts = other.Counts
            End Sub

            ''' <summary>
            ''' A key missing from Counts gives 0. Counts itself must be set before this is called.
            ''' </summary>
            Friend Function GetCount(x As String) As Integer
                Return If(Counts.ContainsKey(x), Counts(x), 0)
            End Function
        End Class

    End Class

End Namespace
