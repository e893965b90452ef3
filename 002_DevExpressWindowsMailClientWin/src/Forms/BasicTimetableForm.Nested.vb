' Holds helper classes nested in BasicTimetableForm. RoomAssignState loads the first- and
' second-semester room maps for one class, then posts a RoomApplyContext callback to the form's UI
' thread with BeginInvoke. That callback stores the maps on the form, annotates both grids, fills
' the room label and repaints. PaletteCheckRunner runs from a WinForms timer tick: it stops the
' timer, rebuilds the palette, compares the palette buttons with the subject list in the current
' and merged modes, and appends a PASS or FAIL report to palette.log.
Namespace Forms
    Partial Public Class BasicTimetableForm
        Inherits EduXtraForm

        <Serializable>
        Friend NotInheritable Class InstanceHolder
            ''' <summary>
            ''' Created once during type initialization and shared everywhere; SubjectPredicate is
            ''' likewise one Shared field, not a per-instance value.
            ''' </summary>
            Public Shared ReadOnly Instance As InstanceHolder = New InstanceHolder()
            Public Shared SubjectPredicate As Predicate(Of String)
        End Class

        ''' <summary>
        ''' All fields are read by LoadRoomsAsync, so they must be assigned before it is called;
        ''' Form is used both in the callback and in the failure path without a null check.
        ''' </summary>
        Friend NotInheritable Class RoomAssignState
            Public Grade As Integer
            Public ClassNumber As Integer
            Public ClassCode As String
            Public Form As BasicTimetableForm

            ''' <summary>
            ''' Both Load calls run on whichever thread calls this method, and only the screen
            ''' update is marshalled. If BeginInvoke throws, for instance because the form's handle
            ''' does not exist, ApplyRooms will never run, so the loading flag is cleared here
            ''' instead.
            ''' </summary>
            Friend Sub LoadRoomsAsync()
                Dim context As New RoomApplyContext()
                context.Parent = Me
                context.Semester1Rooms = DevExpress.WindowsMailClient.Win.Modules.Jeondam.MyClassRooms.Load(Grade, ClassNumber, "1학기", ClassCode, True)
                ' Identical to the previous call except for the semester argument, so the two maps
                ' differ only by semester.
                context.Semester2Rooms = DevExpress.WindowsMailClient.Win.Modules.Jeondam.MyClassRooms.Load(Grade, ClassNumber, "2학기", ClassCode, True)
                Try
                    Form.BeginInvoke(New UiCallback(AddressOf context.ApplyRooms))
                Catch
                    Form._roomsLoading = False
                End Try
            End Sub
        End Class

        Friend NotInheritable Class RoomApplyContext
            Public Semester1Rooms As Dictionary(Of Tuple(Of Integer, Integer), String)
            Public Semester2Rooms As Dictionary(Of Tuple(Of Integer, Integer), String)
            Public Parent As RoomAssignState

            Friend Sub ApplyRooms()
                ' Runs on the UI thread; the flag is cleared first, so it is reset even if a later
                ' step throws.
                Parent.Form._roomsLoading = False
                Parent.Form._rooms1 = Semester1Rooms
                Parent.Form._rooms2 = Semester2Rooms
                ' Load 완료 후 화면 갱신
                Parent.Form.특별실메모달기(Parent.Form.fpMain, Semester1Rooms)
                ' Each grid gets its own semester's map: fpMain receives semester 1 and fpMain2
                ' receives semester 2.
                Parent.Form.특별실메모달기(Parent.Form.fpMain2, Semester2Rooms)
                ' 특별실 레이블 항상 표시
                Try
                    ' The label is filled inside a swallowed Try, so a failure here leaves the
                    ' grids annotated and still lets the repaint below run.
                    Parent.Form.lblRooms.Text = "우리 반 특별실 배정(참고)   1학기: " & DevExpress.WindowsMailClient.Win.Modules.Jeondam.MyClassRooms.요약글(Semester1Rooms) & "      2학기: " & DevExpress.WindowsMailClient.Win.Modules.Jeondam.MyClassRooms.요약글(Semester2Rooms) & "      (누르면 [특별실 배정] 화면이 열립니다)"
                    Parent.Form.lblRooms.Visible = True
                    Parent.Form.footerPanel.Visible = True
                Catch
                End Try
                Try
                    ' Invalidate only queues a repaint, which then shows the annotations just
                    ' applied.
                    Parent.Form.fpMain.Invalidate()
                    Parent.Form.fpMain2.Invalidate()
                Catch
                End Try
            End Sub
        End Class

        Friend NotInheritable Class PaletteCheckRunner
            Public PaletteTimer As System.Windows.Forms.Timer
            Public Form As BasicTimetableForm

            ''' <summary>
            ''' Only the timer is copied from the other runner; Form stays Nothing and must be
            ''' assigned before RunCheck dereferences it.
            ''' </summary>
            Public Sub New(other As PaletteCheckRunner)
                If other IsNot Nothing Then PaletteTimer = other.PaletteTimer
            End Sub

            Friend Sub OnTick(sender As Object, e As EventArgs)
                RunCheck()
            End Sub

            Friend Sub RunCheck()
                ' The timer is stopped before any work, so each Start yields a single check even
                ' when the check is slow.
                PaletteTimer.Stop()
                Dim sb As New System.Text.StringBuilder()
                sb.AppendLine(String.Format("=== 115 과목 팔레트 {0:yyyy-MM-dd HH:mm:ss} · {1}학년 ", DateTime.Now, Form.thak) & String.Format("· 창체분리={0} ===", AppSettings.gChangcheSplit))
                Try
                    ' 현재 모드(창체 분리 OFF/ON)에 맞게 팔레트 생성
                    Form.ShowPalette(Form.fpMain, 1, 1)
                    ' 1) 팔레트 단추 목록
                    Dim btnNames As New List(Of String)
                    If Form.palettePanel IsNot Nothing Then
                        For Each ctrl As Control In Form.palettePanel.Controls
                            If TypeOf ctrl Is Button Then btnNames.Add(ctrl.Text)
                        Next
                    End If
                    sb.AppendLine("팔레트 단추(" & btnNames.Count & "): " & String.Join(" · ", btnNames))
                    Dim palHasHakja As Boolean = False
                    Dim palHasHakgyo As New List(Of String)
                    For Each bt In btnNames
                        ' A palette button counts for "학자" if that text appears anywhere in it,
                        ' while "학교" counts only as an exact match; the combo loop below applies
                        ' the same rules.
                        If bt.Contains("학자") Then palHasHakja = True
                        If bt = "학교" Then palHasHakgyo.Add(bt)
                    Next
                    ' 2) 콤보 드롭다운 목록(GetSubjectList)
                    Dim comboItems() As String = Form.GetSubjectList()
                    sb.AppendLine("콤보 목록: " & String.Join(" · ", comboItems))
                    Dim comboHasHakja As Boolean = False
                    Dim comboHasHakgyo As New List(Of String)
                    For Each ci In comboItems
                        If ci.Contains("학자") Then comboHasHakja = True
                        If ci = "학교" Then comboHasHakgyo.Add(ci)
                    Next
                    ' 3) 통합 모드(창체 분리 OFF)의 콤보 자리배치 — 확인 후 원래 설정으로 되돌린다.
                    Dim savedChgSplit As Boolean = AppSettings.gChangcheSplit
                    Dim comboItemsOn() As String = Nothing
                    Try
                        AppSettings.gChangcheSplit = False
                        comboItemsOn = Form.GetSubjectList()
                    Finally
                        AppSettings.gChangcheSplit = savedChgSplit
                    End Try
                    Dim posOffOn As Boolean = False
                    If comboItemsOn IsNot Nothing Then
                        sb.AppendLine("콤보 목록(통합 모드): " & String.Join(" · ", comboItemsOn))
                        Dim iC As Integer = System.Array.IndexOf(comboItemsOn, "창체")
                        Dim iH As Integer = System.Array.IndexOf(comboItemsOn, "학자(학)")
                        ' This check passes only when both items exist and "창체" sits directly
                        ' before "학자(학)". For example, indexes 3 and 4 pass, 4 and 3 fail, and a
                        ' missing item gives -1 and fails.
                        posOffOn = (iC >= 0 AndAlso iH >= 0 AndAlso iC = iH - 1)
                        sb.AppendLine(String.Format("  통합 모드 「창체」 자리 = {0} · 「학자(학)」 = {1} → {2}", iC, iH, If(posOffOn, "바로 앞(OK)", "어긋남")))
                    End If
                    sb.AppendLine("RESULT: " & If(palHasHakja AndAlso comboHasHakja AndAlso palHasHakgyo.Count = 0 AndAlso comboHasHakgyo.Count = 0 AndAlso posOffOn, "PASS (학자(학) 팔레트·콤보 둘 다 있음 · 학교 없음 · 통합 모드 자리 맞음)", "FAIL — 학자(학) 팔레트=" & palHasHakja & "·콤보=" & comboHasHakja & " · 남으면 안 되는 것 팔레트[" & String.Join(",", palHasHakgyo) & "]·콤보[" & String.Join(",", comboHasHakgyo) & "]" & If(posOffOn, "", " · 통합 모드 「창체」 자리 어긋남")))
                Catch ex As Exception
                    ' Errors are recorded as a report line rather than rethrown, so the log is
                    ' still written below.
                    sb.AppendLine("검증 오류: " & ex.Message)
                End Try
                Try
                    ' The report is appended to palette.log beside the executable. Write failures
                    ' are ignored, so a logging error never surfaces from the tick.
                    Dim plog As String = System.IO.Path.Combine(Application.StartupPath, "palette.log")
                    System.IO.File.AppendAllText(plog, sb.ToString(), New System.Text.UTF8Encoding(True))
                Catch
                End Try
            End Sub
        End Class
    End Class
End Namespace
