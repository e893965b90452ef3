' Holds the event handlers and verification routines of a year timetable form built on a FarPoint
' Spread grid. Button and combo handlers drive loading, saving and a web upload through LoadData,
' SaveData and UpdateHoursSummary. Handlers for external change notifications filter by thak and
' tban, then run LoadData on the UI thread, queuing it through BeginInvoke when called from
' another thread. The isLoading flag is shared state: code that rewrites cells or the semester
' combo raises it first and clears it afterwards, and the shown handlers return early while it is
' set. The Run and Dump routines toggle controls or fill cells, read the grid back, and write
' UTF-8 logs, some with PNG screenshots, into the application base folder.
Imports System.IO
Imports System.Runtime.CompilerServices
Imports DevExpress.Utils
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils
Imports FarPoint.Win.Spread
Imports System.Text.Json
Imports System.Text
Imports DevExpress.XtraEditors

Namespace Forms
    Partial Public Class YearTimetableForm
        Inherits EduXtraForm


        ' 학년, 반, 학기


        ' 전체 정렬 월 블록의 평일 열

        ' 요일별 시작 열 (월,화,수,목,금)

        ' 주간시수 표시 열

        ' 연간 로드 중 여부
        ' 자신이 시수변경을 방송하는 중

        ' 시수미리보기 showHours 연결용
        Private sisuForm As SisuPreviewForm
        ' 창체 원시 시수 (입/자/동/진/창). 시수변경 방송 수신 시에는 주간 재계산(UpdateHoursSummary)만 한다.

        ' FORM 도구 요소정의 ---------------------------------------

        Friend WithEvents btnSave As Button
        ''' <summary>
        ''' Starts a local save followed by a background web upload; see btnWebSave_Click.
        ''' </summary>
        Friend WithEvents btnWebSave As Button

        ''' <summary>
        ''' Shows the progress text set when the web upload starts.
        ''' </summary>
        Friend WithEvents footerLabel As Label

        ' 액티브 타임테이블 --------------------------
        Friend WithEvents Spread As FpSpread

        ' 시수 요약 그리드
        Friend WithEvents fpHoursSummary As FpSpread

        ''' <summary>
        ''' Flips chkBaSeulJeul once while a DialogAutoCloser timer runs, so a dialog raised during
        ''' the change can be answered with answer by the closer's tick handler. It then logs the
        ''' starting and resulting check and grid state and takes a screenshot.
        ''' </summary>
        Private Sub RunBsjPromptVerify(answer As String)
            Dim closer As New DialogAutoCloser(Nothing)
            closer.OwnerForm = Me
            closer.ButtonChoice = answer
            Dim sb As New StringBuilder()
            closer.OutputFolder = AppDomain.CurrentDomain.BaseDirectory
            ' A failure to maximize is ignored so that the check still runs.
            Try
                Me.WindowState = FormWindowState.Maximized
            Catch ex As Exception
            End Try
            ' Pumping messages around the 400 ms pause lets the maximized layout paint before the
            ' starting state is read.
            Application.DoEvents()
            System.Threading.Thread.Sleep(400)
            Application.DoEvents()
            sb.AppendLine(String.Format("=== 바슬즐 확인창 검증({0}) {1:yyyy-MM-dd HH:mm:ss} ({2}학년 {3}반) ===", closer.ButtonChoice, DateTime.Now, thak, tban))
            Dim startChecked As Boolean = chkBaSeulJeul.Checked
            Dim startState As String = BsjStateLine()
            sb.AppendLine("시작: 체크=" & CStr(startChecked) & " · " & startState)
            closer.Clicked = False
            ' The timer is started before the change. If the change shows a modal dialog, the next
            ' line does not return until that dialog closes, and the 1200 ms ticks fire from the
            ' dialog's own message loop, which lets the closer answer it.
            closer.CheckTimer = New Timer() With {.Interval = 1200}
            AddHandler closer.CheckTimer.Tick, AddressOf closer.OnCheckTick
            closer.CheckTimer.Start()
            chkBaSeulJeul.Checked = Not chkBaSeulJeul.Checked
            closer.CheckTimer.Stop()
            closer.CheckTimer.Dispose()
            Application.DoEvents()
            sb.AppendLine("확인창 표시·응답됨: " & CStr(closer.Clicked))
            sb.AppendLine(String.Format("응답 후: 체크={0} · {1}", chkBaSeulJeul.Checked, BsjStateLine()))
            ' With "cancel", both the check and BsjStateLine must equal their starting values; any
            ' other answer only requires that the check flipped.
            If closer.ButtonChoice = "cancel" Then
                sb.AppendLine("취소 원복(체크 원상+상태 무변화): " & (chkBaSeulJeul.Checked = startChecked AndAlso BsjStateLine() = startState).ToString())
            Else
                sb.AppendLine("확인 즉시반응(체크 전환됨): " & (Not (chkBaSeulJeul.Checked = startChecked)).ToString())
            End If
            ' The answer is part of the image name, for example bsjprompt_after_cancel.png, so
            ' runs with different answers keep separate images; bsjprompt.log is overwritten on
            ' every run.
            BsjCapture(Path.Combine(closer.OutputFolder, String.Format("bsjprompt_after_{0}.png", closer.ButtonChoice)))
            ' UTF8Encoding(True) writes a byte-order mark at the start of the log.
            File.WriteAllText(Path.Combine(closer.OutputFolder, "bsjprompt.log"), sb.ToString(), New UTF8Encoding(True))
        End Sub

        ''' <summary>
        ''' Flips chkBaSeulJeul six times, logging BsjStateLine after each flip and taking
        ''' screenshots after the first two. GridVerifyReport output is compared before and after so
        ''' that the grid is confirmed to return to its starting values.
        ''' </summary>
        Private Sub RunBsjToggleVerify()
            Dim sb As New StringBuilder()
            Dim outDir As String = AppDomain.CurrentDomain.BaseDirectory
            Try
                Me.WindowState = FormWindowState.Maximized
            Catch ex As Exception
            End Try
            Application.DoEvents()
            ' With EASYEDU_SISUPREVIEW set to 1, the wait is 3500 ms instead of 400 ms, and the
            ' hours summary is recalculated and both preview views repainted before anything is
            ' measured.
            System.Threading.Thread.Sleep(If(Environment.GetEnvironmentVariable("EASYEDU_SISUPREVIEW") = "1", 3500, 400))
            Application.DoEvents()
            If Environment.GetEnvironmentVariable("EASYEDU_SISUPREVIEW") = "1" Then
                Try
                    UpdateHoursSummary(False)
                Catch ex As Exception
                End Try
                Application.DoEvents()
                Try
                    If sisuForm IsNot Nothing Then sisuForm.Refresh()
                    If fpHoursSummary IsNot Nothing Then fpHoursSummary.Refresh()
                Catch ex As Exception
                End Try
                System.Threading.Thread.Sleep(1200)
                Application.DoEvents()
            End If
            ' Drops lines beginning "=== gridverify" and rejoins the rest with LF, so the
            ' comparison covers only the report body and CRLF and LF output compare equal.
            Dim stripGridHeader = Function(rpt As String)
                                      Dim nl As String = vbLf
                                      Dim lines() As String = rpt.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.None)
                                      Return String.Join(nl, lines.Where(Function(l) Not l.StartsWith("=== gridverify")).ToArray())
                                  End Function
            ' before stays "" if the first report throws, and the final check needs a non-empty
            ' before, so the result is False in that case even when after is also "".
            Dim before As String = ""
            Dim after As String
            Try
                before = stripGridHeader(GridVerifyReport())
            Catch ex As Exception
                sb.AppendLine("before 보고 실패: " & ex.Message)
            End Try
            sb.AppendLine(String.Format("=== 바슬즐 토글 즉시반응 검증 {0:yyyy-MM-dd HH:mm:ss} ({1}학년 {2}반) ===", DateTime.Now, thak, tban))
            sb.AppendLine("시작 모드: " & If(chkBaSeulJeul.Checked, "분리", "통합"))
            sb.AppendLine("시작 상태: " & BsjStateLine())
            Try
                ' Dumps rows 0 to 10 at most of the fpHoursSummary active sheet; cells in hidden
                ' columns get a "×" prefix, so a hidden cell holding 3 appears as ×[3].
                If Environment.GetEnvironmentVariable("EASYEDU_SISUPREVIEW") = "1" AndAlso fpHoursSummary IsNot Nothing AndAlso fpHoursSummary.Sheets.Count > 0 Then
                    Dim sheet As SheetView = fpHoursSummary.ActiveSheet
                    sb.AppendLine("── 125 시수미리보기 시트 내용 ──")
                    For r As Integer = 0 To Math.Min(10, sheet.RowCount - 1)
                        Dim cells As New List(Of String)()
                        For c As Integer = 0 To sheet.ColumnCount - 1
                            Dim v As String = If(sheet.Cells(r, c).Value, "").ToString()
                            Dim vis As Boolean = sheet.Columns(c).Visible
                            cells.Add(If(vis, "", "×") & "[" & v & "]")
                        Next
                        sb.AppendLine("  r" & CStr(r) & ": " & String.Join("", cells))
                    Next
                End If
            Catch ex As Exception
                sb.AppendLine("125 덤프 오류: " & ex.Message)
            End Try
            BsjCapture(Path.Combine(outDir, "bsj_0_start.png"))
            ' Six flips bring the check back to its starting value, and DoEvents after each flip
            ' lets its handling finish before the state is read. Only flips 1 and 2 get a 200 ms
            ' pause and a screenshot named after the new mode, for example bsj_1_split.png when
            ' the check became set.
            For i As Integer = 1 To 6
                chkBaSeulJeul.Checked = Not chkBaSeulJeul.Checked
                Application.DoEvents()
                sb.AppendLine(String.Format("토글{0} → {1}: {2}", i, If(chkBaSeulJeul.Checked, "분리", "통합"), BsjStateLine()))
                If i <= 2 Then
                    System.Threading.Thread.Sleep(200)
                    Application.DoEvents()
                    BsjCapture(Path.Combine(outDir, String.Format("bsj_{0}_{1}.png", i, If(chkBaSeulJeul.Checked, "split", "tong"))))
                End If
            Next
            after = ""
            Try
                after = stripGridHeader(GridVerifyReport())
            Catch ex As Exception
                sb.AppendLine("after 보고 실패: " & ex.Message)
            End Try
            sb.AppendLine("왕복 3회 후 그리드↔DB 대조 보고 동일(값 불변): " & (before <> "" AndAlso before = after).ToString())
            ' When the reports differ, both are written out in full so that they can be compared.
            If before <> after Then
                sb.AppendLine("── before ──")
                sb.AppendLine(before)
                sb.AppendLine("── after ──")
                sb.AppendLine(after)
            End If
            File.WriteAllText(Path.Combine(outDir, "bsjtoggle.log"), sb.ToString(), New UTF8Encoding(True))
        End Sub

        ''' <summary>
        ''' Counts cells over visible rows from 2 and columns 8 to 67, capped by ColumnCount: cells
        ''' whose trimmed text is 바, 슬 or 즐, how many of those have the AppSettings.ClrTonghapBg
        ''' background, and cells reading 통. For example, 4 such cells with 1 colored and 2 통 cells
        ''' give "바슬즐셀=4 오렌지=1 통셀=2" followed by the semester totals.
        ''' </summary>
        Private Function BsjStateLine() As String
            Dim sheet As SheetView = Spread.ActiveSheet
            Dim bsjCells As Integer = 0
            Dim orange As Integer = 0
            Dim tongCells As Integer = 0
            For r As Integer = 2 To sheet.RowCount - 1
                If Not sheet.Rows(r).Visible Then Continue For
                For c As Integer = 8 To Math.Min(sheet.ColumnCount - 1, 67)
                    Dim t As String = SafeGetText(sheet, r, c).Trim()
                    If t = "바" OrElse t = "슬" OrElse t = "즐" Then
                        bsjCells += 1
                        ' ToArgb compares only the color value, so a named color and an identical
                        ' color built from components still match.
                        If sheet.Cells(r, c).BackColor.ToArgb() = AppSettings.ClrTonghapBg.ToArgb() Then orange += 1
                    ElseIf t = "통" Then
                        tongCells += 1
                    End If
                Next
            Next
            Dim sem1 As Dictionary(Of String, Integer) = Nothing
            Dim sem2 As Dictionary(Of String, Integer) = Nothing
            Dim sums As String = ""
            Try
                ' Any failure here, including a dictionary left as Nothing, only removes the
                ' semester totals from the line.
                CalcSubjectHoursBySemester(sem1, sem2)
                sums = " · 1학기합=" & CStr(sem1.Values.Sum()) & " 2학기합=" & CStr(sem2.Values.Sum())
            Catch ex As Exception
            End Try
            Return String.Format("바슬즐셀={0} 오렌지={1} 통셀={2}{3}", bsjCells, orange, tongCells, sums)
        End Function

        ''' <summary>
        ''' Copies the screen area under the form's bounds into a PNG, so anything covering the form
        ''' on screen is captured too. Errors such as an unwritable path are swallowed so that
        ''' verification continues.
        ''' </summary>
        Private Sub BsjCapture(filePath As String)
            Try
                Dim rect As Rectangle = Me.Bounds
                Using bmp As New Bitmap(rect.Width, rect.Height)
                    Using g As Graphics = Graphics.FromImage(bmp)
                        g.CopyFromScreen(rect.Location, Point.Empty, rect.Size)
                    End Using
                    bmp.Save(filePath, System.Drawing.Imaging.ImageFormat.Png)
                End Using
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Writes "입" into four columns from each dayCols start, for days 0 to 4 and rows 2 to 7,
        ''' skipping cells whose Tag 입학초기보호 accepts. It then recalculates hours and appends raw and
        ''' reclassified counts to changche_verify.log. With nothing protected and enough rows and
        ''' columns, count is 6×5×4 = 120.
        ''' </summary>
        Private Sub RunChangTestForVerify()
            Dim sheet As SheetView = Spread.ActiveSheet
            If sheet Is Nothing Then Return
            ' isLoading is held during the bulk write, the same flag the shown handlers check so
            ' that they ignore events while loading.
            isLoading = True
            Dim count As Integer = 0
            For w As Integer = 0 To 5
                Dim r As Integer = 2 + w
                ' Stops at the first row beyond the sheet; columns past ColumnCount are skipped
                ' one by one instead.
                If Not (r < sheet.RowCount) Then Exit For
                For d As Integer = 0 To 4
                    Dim baseCol As Integer = dayCols(d)
                    For p As Integer = 0 To 3
                        Dim c As Integer = baseCol + p
                        If c < sheet.ColumnCount Then
                            Dim tag As String = If(sheet.Cells(r, c).Tag?.ToString(), "")
                            If 입학초기보호(tag) Then Continue For
                            sheet.Cells(r, c).Value = "입"
                            count += 1
                        End If
                    Next
                Next
            Next
            isLoading = False
            Dim sem1 As Dictionary(Of String, Integer) = Nothing
            Dim sem2 As Dictionary(Of String, Integer) = Nothing
            CalcSubjectHoursBySemester(sem1, sem2)
            ' Reclassify창체자동진 receives local copies: the first log line prints the raw fields and
            ' the second prints these copies after the call.
            Dim ja As Integer = rawJa1
            Dim dong As Integer = rawDong1
            Dim jin As Integer = rawJin1
            Reclassify창체자동진(ja, dong, jin)
            ' 창 counts as 0 when sem1 is Nothing or has no "창" key.
            Dim chang As Integer = If(sem1 IsNot Nothing AndAlso sem1.ContainsKey("창"), sem1("창"), 0)
            File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "changche_verify.log"),
                String.Format("[CHANGTEST] 입셀 {0}개 흉내 | 원시: 창순수={1} 입={2} 명시(자{3}/동{4}/진{5})", count, rawChang1, rawIp1, rawJa1, rawDong1, rawJin1) & Environment.NewLine &
                String.Format("[CHANGTEST] 병기 표시 = ""{0}, 입{1}(자{2}/동{3}/진{4})""", chang, rawIp1, ja, dong, jin) & Environment.NewLine,
                Encoding.UTF8)
        End Sub

        ''' <summary>
        ''' For rows 2 to 10 whose column-2 text starts with "3.", writes ten cells from each
        ''' weekday start column, with blanks shown as "·", to fullsort_verify.log. The file is
        ''' overwritten each time, and any error leaves it unwritten.
        ''' </summary>
        Private Sub DumpMarchForVerify()
            Try
                Dim sheet As SheetView = Spread.ActiveSheet
                Dim sb As New StringBuilder()
                sb.AppendLine(String.Format("=== 전체정렬 후 3월 덤프  {0:HH:mm:ss}  ({1}학년 {2}반, hakki={3}) ===", DateTime.Now, thak, tban, hakki))
                Dim cols() As Integer = {COL_MON, COL_TUE, COL_WED, COL_THU, COL_FRI}
                Dim dayNames() As String = {"월", "화", "수", "목", "금"}
                For r As Integer = 2 To Math.Min(sheet.RowCount - 1, 10)
                    Dim dateText As String = SafeGetText(sheet, r, 2).Trim()
                    If Not dateText.StartsWith("3.") Then Continue For
                    sb.Append(String.Format("[{0}] ", dateText))
                    For d As Integer = 0 To 4
                        Dim cells As New List(Of String)()
                        For k As Integer = 0 To 9
                            Dim v As String = SafeGetText(sheet, r, cols(d) + k).Trim()
                            cells.Add(If(v = "", "·", v))
                        Next
                        sb.Append(String.Format("{0}={1}  ", dayNames(d), String.Join("", cells)))
                    Next
                    sb.AppendLine()
                Next
                File.WriteAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "fullsort_verify.log"), sb.ToString(), Encoding.UTF8)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Reruns UpdateHoursSummary(False) when an hours-change broadcast arrives. The broadcast
        ''' is ignored while this form is itself raising one or is loading, so the form does not
        ''' react to its own notification. 학년 of -1 applies to every grade; any other value must
        ''' equal thak.
        ''' </summary>
        Private Sub On시수조정ChangedExternal(학년 As Integer)
            If raising시수 OrElse isLoading Then Return
            If 학년 <> -1 AndAlso Not (학년 = thak) Then Return
            ' BeginInvoke needs a live window handle, hence this check before queuing.
            If Me.IsDisposed OrElse Not Me.IsHandleCreated Then Return
            Try
                ' BeginInvoke queues the update and returns at once, so the broadcaster is not
                ' held up; errors in the queued update are swallowed.
                Me.BeginInvoke(New MethodInvoker(Sub()
                                                      Try
                                                          UpdateHoursSummary(False)
                                                      Catch ex As Exception
                                                      End Try
                                                  End Sub))
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' An EASYEDU_ASID value, when non-empty, overrides Module_App.학반아이디. An empty id returns
        ''' False without consulting AppSettings. An id starting "비-", or a DB row whose 구분 is
        ''' "비교과", returns True. Otherwise, including when the lookup throws, the result comes from
        ''' AppSettings.Is비교과().
        ''' </summary>
        Private Function Detect비교과신분() As Boolean
            Try
                Dim asId As String = ""
                Try
                    asId = Module_App.학반아이디
                Catch ex As Exception
                    asId = ""
                End Try
                Dim asEnv As String = Environment.GetEnvironmentVariable("EASYEDU_ASID")
                If Not String.IsNullOrEmpty(asEnv) Then asId = asEnv
                If asId Is Nothing Then asId = ""
                asId = asId.Trim()
                If asId = "" Then Return False
                If asId.StartsWith("비-") Then Return True
                Try
                    Dim row = EasyEduDb.Get학반ById(asId)
                    If row IsNot Nothing AndAlso row("구분").ToString() = "비교과" Then Return True
                Catch
                End Try
            Catch
            End Try
            Return AppSettings.Is비교과()
        End Function

        ''' <summary>
        ''' Sets only the active sheet to ReadOnly. It hides every control named btnSave,
        ''' btnSaveSort or btnSaveOther found anywhere in the control tree, then retitles and widens
        ''' headerLabel; errors go to Debug output.
        ''' </summary>
        Private Sub ApplyBigyoReadonly()
            Try
                If Spread.Sheets.Count > 0 AndAlso Spread.ActiveSheet IsNot Nothing Then
                    Spread.ActiveSheet.OperationMode = OperationMode.ReadOnly
                End If
                Dim names = New String() {"btnSave", "btnSaveSort", "btnSaveOther"}
                For Each nm In names
                    Dim arr = Me.Controls.Find(nm, True)
                    For Each ctrl In arr
                        ctrl.Visible = False
                    Next
                Next
                If headerLabel IsNot Nothing Then
                    headerLabel.Text = "연간시간표 (조회 전용 · 비교과)"
                    headerLabel.Size = New Size(560, 48)
                End If
            Catch ex As Exception
                Debug.WriteLine("ApplyBigyoReadonly 오류: " & ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Reloads only for changes to grade thak, queuing LoadData through BeginInvoke when called
        ''' off the UI thread.
        ''' </summary>
        Private Sub OnHangsaChangedExternal(학년 As Integer)
            Try
                If Me.IsDisposed OrElse Me.Disposing Then Return
                If Not (학년 = thak) Then Return
                If Me.InvokeRequired Then
                    Me.BeginInvoke(New LoadDataHandler(Sub() LoadData(Nothing)))
                Else
                    LoadData(Nothing)
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Reloads on every notification, since there is no grade or class filter.
        ''' </summary>
        Private Sub On학사공휴ChangedExternal()
            Try
                If Me.IsDisposed OrElse Me.Disposing Then Return
                If Me.InvokeRequired Then
                    Me.BeginInvoke(New LoadDataHandler(Sub() LoadData(Nothing)))
                Else
                    LoadData(Nothing)
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Reloads only when both 학년 equals thak and 반 equals tban.
        ''' </summary>
        Private Sub On전담ChangedExternal(학년 As Integer, 반 As Integer)
            Try
                If Me.IsDisposed OrElse Me.Disposing Then Return
                If 학년 <> thak OrElse Not (반 = tban) Then Return
                If Me.InvokeRequired Then
                    Me.BeginInvoke(New LoadDataHandler(Sub() LoadData(Nothing)))
                Else
                    LoadData(Nothing)
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Reloads on every notification, like the 학사공휴 handler.
        ''' </summary>
        Private Sub On비교과ChangedExternal()
            Try
                If Me.IsDisposed OrElse Me.Disposing Then Return
                If Me.InvokeRequired Then
                    Me.BeginInvoke(New LoadDataHandler(Sub() LoadData(Nothing)))
                Else
                    LoadData(Nothing)
                End If
            Catch ex As Exception
            End Try
        End Sub

        Private Sub SetupSemesterCombo()
            ' isLoading makes cboSemester_SelectedIndexChanged skip OnSemesterChanged while the
            ' items are refilled; index 2 selects "연간".
            isLoading = True
            cboSemester.Items.Clear()
            cboSemester.Items.Add("1학기")
            cboSemester.Items.Add("2학기")
            cboSemester.Items.Add("연간")
            cboSemester.SelectedIndex = 2
            isLoading = False
        End Sub

        Private Sub SetupSubjectCombo()
            cboSubject.Items.Clear()
            Dim subjectList() As String
            ' thak up to 2 uses subjects12 and 3 to 4 uses subjects34; every other value,
            ' including anything above 6, uses subjects56. The first item is selected if there is
            ' one.
            If thak <= 2 Then
                subjectList = subjects12
            ElseIf thak <= 4 Then
                subjectList = subjects34
            Else
                subjectList = subjects56
            End If
            For Each s As String In subjectList
                cboSubject.Items.Add(s)
            Next
            If cboSubject.Items.Count > 0 Then cboSubject.SelectedIndex = 0
        End Sub

        ''' <summary>
        ''' Hides every subject button and picks the visible set from thak and chkBaSeulJeul. Those
        ''' buttons are then laid out left to right from x = 10, with 4 px gaps.
        ''' </summary>
        Private Sub UpdateSubjectButtonsVisibility()
            btn국어.Visible = False
            btn사회.Visible = False
            btn수학.Visible = False
            btn과학.Visible = False
            btn도덕.Visible = False
            btn체육.Visible = False
            btn음악.Visible = False
            btn미술.Visible = False
            btn영어.Visible = False
            btn실과.Visible = False
            btn창체.Visible = False
            btn슬기.Visible = False
            btn바른생활.Visible = False
            btn즐거운생활.Visible = False
            Dim visibleButtons As New List(Of Button)()
            If thak <= 2 Then
                If chkBaSeulJeul.Checked Then
                    visibleButtons.AddRange(New Button() {btn국어, btn수학, btn바른생활, btn슬기, btn즐거운생활, btn창체})
                Else
                    ' When the check is cleared for thak up to 2, btn슬기 becomes "통합" in both Text
                    ' and Tag. The block below restores "슬기" when the check is set, so each call
                    ' makes the label follow the check.
                    btn슬기.Text = "통합"
                    btn슬기.Tag = "통합"
                    visibleButtons.AddRange(New Button() {btn국어, btn수학, btn슬기, btn창체})
                End If
            ElseIf thak <= 4 Then
                visibleButtons.AddRange(New Button() {btn국어, btn사회, btn수학, btn과학, btn도덕, btn체육, btn음악, btn미술, btn영어, btn창체})
            Else
                visibleButtons.AddRange(New Button() {btn국어, btn사회, btn수학, btn과학, btn도덕, btn체육, btn음악, btn미술, btn영어, btn실과, btn창체})
            End If
            If thak <= 2 AndAlso chkBaSeulJeul.Checked Then
                btn슬기.Text = "슬기"
                btn슬기.Tag = "슬기"
            End If
            If AppSettings.gChangcheSplit Then
                btn창체.Text = "창체(자)"
                btn창체.Tag = "창체(자)"
            Else
                btn창체.Text = "창체"
                btn창체.Tag = "창체"
            End If
            Dim x As Integer = 10
            For Each btn As Button In visibleButtons
                btn.Visible = True
                ' Width is the text width plus 20, with a minimum of 60: text measuring 30 px
                ' gives 60 and 70 px gives 90.
                Dim w As Integer = TextRenderer.MeasureText(btn.Text, btn.Font).Width + 20
                btn.Size = New Size(Math.Max(60, w), 28)
                btn.Location = New Point(x, 4)
                x += btn.Width + 4
            Next
        End Sub

        Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
            PromptSaveAndClose()
        End Sub

        ''' <summary>
        ''' Saves locally first, disables the button and shows progress, then runs ctx.SaveToWeb on
        ''' a thread-pool thread; nothing in this method enables the button again.
        ''' </summary>
        Private Sub btnWebSave_Click(sender As Object, e As EventArgs) Handles btnWebSave.Click
            Dim ctx As New WebSaveContext()
            ctx.OwnerForm = Me
            SaveData()
            btnWebSave.Enabled = False
            footerLabel.Text = "  전체 시간표에 등록 중…"
            ctx.Year = thak
            ctx.Term = tban
            ctx.Data = AppSettings.gYear
            ' SaveToWeb runs off the UI thread, so any control access from it has to be
            ' marshalled, for example through OwnerForm.
            Task.Run(New Action(AddressOf ctx.SaveToWeb))
        End Sub

        Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
            ' BlockIfRestoreView can cancel the save; the hours summary is recalculated before
            ' SaveData.
            If BlockIfRestoreView() Then Return
            UpdateHoursSummary(False)
            SaveData()
        End Sub

        Private Sub btn새로고침_Click(sender As Object, e As EventArgs) Handles btn새로고침.Click
            ' Asks for confirmation only when isDirty, because LoadData discards unsaved edits.
            If isDirty Then
                Dim answer As DialogResult = EduMsg.Show("저장하지 않은 변경이 있습니다. 새로고침하면 사라집니다." & vbCrLf & "계속하시겠습니까?", "새로고침", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If answer <> DialogResult.Yes Then Return
            End If
            LoadData(Nothing)
            EnsureSisuFormVisible()
        End Sub

        Private Sub btnSubjectFind_Click(sender As Object, e As EventArgs) Handles btnSubjectFind.Click
            OnSubjectFindClick(sender, e)
        End Sub

        Private Sub cboSemester_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSemester.SelectedIndexChanged
            ' Changes made while either loading flag is set do not trigger OnSemesterChanged.
            If isLoading OrElse isLoadingAnnual Then Return
            OnSemesterChanged(sender, e)
        End Sub

        Private Sub chkShowHours_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowHours.CheckedChanged
            Dim showHours As Boolean = chkShowHours.Checked
            Try
                ' The preference is written to the registry before the sheet check, so it is kept
                ' even when no sheet exists.
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\" & AppSettings.RegRoot & "\FormSettings", "SiganpyoShowHours", If(showHours, 1, 0))
            Catch ex As Exception
            End Try
            _sisuWanted = showHours
            If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return
            Dim sheet As SheetView = Spread.ActiveSheet
            ' Shows or hides columns COL_WEEKLY_START to 88, capped by ColumnCount. When showing,
            ' ApplyWeeklyColumnVisibility then adjusts which of them stay visible.
            For c As Integer = COL_WEEKLY_START To Math.Min(88, sheet.ColumnCount - 1)
                sheet.Columns(c).Visible = showHours
            Next
            If showHours Then ApplyWeeklyColumnVisibility()
            Try
                PositionToolPanel()
            Catch ex As Exception
            End Try
            Try
                Spread.Refresh()
            Catch ex As Exception
            End Try
        End Sub


    End Class
End Namespace
