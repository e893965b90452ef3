' Carries out the actions of the horizontal weekly plan form: switching to another weekly form
' type, restoring saved window bounds, keeping per-week book and pledge text in the registry,
' previewing and exporting (HWP, PDF upload, web page), footer configuration dialogs, and test
' entry points. Most methods read shared form state (currentWeek, tyear, hakki, thak, tban and the
' active sheet of fpSpread1). Reloading a week always follows the same order: set currentWeek,
' then LoadWeekData, then UpdateDisplay. Preview paths try the document-style builder first and
' fall back to grid-style HTML taken from the sheet. Most handlers catch their own exceptions and
' report them in footerLabel or an EduMsg box.
Imports System.Text.Json
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports Microsoft.AspNetCore.SignalR.Client
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services


Namespace Forms
Partial Public Class WeeklyHorizForm
    Inherits EduXtraForm

#Region " 필드/상수 "

#End Region

#Region "학급 설정 (시트 A1에 저장, 같은 파일에서 공유)"

#End Region

#Region "책정보 관련"

#End Region

#Region "주간학습안내 형태선택"

#End Region

#Region "주간 형태 전환 (형태선택 없이 직접)"

    ''' <summary>
    ''' Opens the form matching formType 2, 3 or 7 and hides this one. Any other value, including 1,
    ''' leaves frm as Nothing, so nothing happens and this form stays visible.
    ''' </summary>
    Private Sub SwitchToType(ByVal formType As Integer)
        Dim frm As System.Windows.Forms.Form = Nothing
        Select Case formType
            Case 2
                frm = New WeeklyPlanForm()
            Case 3
                frm = New WeeklySubjectForm()
            Case 7
                frm = New WeeklyJeondamForm()
        End Select
        If frm IsNot Nothing Then
            frm.Show()
            ' The handler is attached after Show, so closing the new form calls CloseForm on this
            ' hidden form.
            AddHandler frm.FormClosed, Sub(s, args) CloseForm()
            Me.Hide()
        End If
    End Sub

#End Region

#Region " 주간계획(책-교과-차시) 테이블 "


    ''' <summary>
    ''' Each registry read returns Nothing when the key or value is absent, and every size and
    ''' position step below tests for that. A non-numeric stored value makes CInt throw; the empty
    ''' Catch then keeps whatever bounds were already applied.
    ''' </summary>
    Private Sub RestoreFormBounds()
        Try
            Dim savedLeft As Object = Microsoft.Win32.Registry.GetValue(
            "HKEY_CURRENT_USER\Software\LanlenixInfo\LanlenixTogether\WeeklyHoriz", "Left", Nothing)
            Dim savedTop As Object = Microsoft.Win32.Registry.GetValue(
            "HKEY_CURRENT_USER\Software\LanlenixInfo\LanlenixTogether\WeeklyHoriz", "Top", Nothing)
            Dim savedWidth As Object = Microsoft.Win32.Registry.GetValue(
            "HKEY_CURRENT_USER\Software\LanlenixInfo\LanlenixTogether\WeeklyHoriz", "Width", Nothing)
            Dim savedHeight As Object = Microsoft.Win32.Registry.GetValue(
            "HKEY_CURRENT_USER\Software\LanlenixInfo\LanlenixTogether\WeeklyHoriz", "Height", Nothing)

            ' 위치/크기(StartPosition=Manual + SetBounds)가 우선 — 크기창은 직접 지정 방식으로 통일합니다.
            StartPosition = FormStartPosition.Manual
            ' The primary screen's working area supplies the size limits and the fallback
            ' position.
            Dim wa = Screen.PrimaryScreen.WorkingArea

            Dim bw As Integer = If(savedWidth IsNot Nothing, CInt(savedWidth), Me.Width)
            Dim bh As Integer = If(savedHeight IsNot Nothing, CInt(savedHeight), Me.Height)
            ' The minimum outer width keeps btnWebCircle fully visible with 24 px to spare. It
            ' adds the frame width (Width minus ClientSize.Width) so the limit applies to the
            ' whole window. Example: btnWebCircle.Right = 900 and a 16 px frame give 940.
            Dim MIN_CLIENT_RIGHT As Integer = btnWebCircle.Right + 24 + (Width - ClientSize.Width)
            ' Width is raised to the minimum first and then capped to the primary screen. With a
            ' minimum of 940, a saved width of 800 becomes 940; with a 1920 px working area, a
            ' saved 2500 becomes 1920. Height is only capped.
            bw = Math.Max(bw, MIN_CLIENT_RIGHT) : bw = Math.Min(bw, wa.Width) : bh = Math.Min(bh, wa.Height)

            ' Left/Top은 몇 픽셀 겹쳐도 타이틀바가 남으면 드래그 가능 — 완전 포함은 요구하지 않습니다
            Dim placed As Boolean = False
            If savedLeft IsNot Nothing AndAlso savedTop IsNot Nothing Then
                Dim target As New Rectangle(CInt(savedLeft), CInt(savedTop), bw, bh)
                ' Whether the window lands on a screen is judged by its center point alone. A
                ' window at (-100, 50) sized 1200×800 has its center at (500, 450), so it is still
                ' placed.
                Dim center As New Point(target.X + target.Width \ 2, target.Y + target.Height \ 2)
                For Each scr In Screen.AllScreens
                    If scr.WorkingArea.Contains(center) Then
                        ' The size is capped again to the matched screen, which may be smaller
                        ' than the primary one.
                        SetBounds(target.X, target.Y,
                             Math.Min(bw, scr.WorkingArea.Width),
                             Math.Min(bh, scr.WorkingArea.Height))
                        placed = True : Exit For
                    End If
                Next
            End If
            ' The saved position is ignored when it is missing or its center lies on no screen;
            ' the window then sits 40 px inside the primary working area.
            If Not placed Then SetBounds(wa.X + 40, wa.Y + 40, bw, bh)

            Dim savedState = Microsoft.Win32.Registry.GetValue(
            "HKEY_CURRENT_USER\Software\LanlenixInfo\LanlenixTogether\WeeklyHoriz", "창상태", Nothing)
            ' A missing state value and "Max" both maximize the window. Any other stored string
            ' leaves WindowState unchanged.
            If savedState Is Nothing Then
                WindowState = FormWindowState.Maximized
            ElseIf Convert.ToString(savedState) = "Max" Then
                WindowState = FormWindowState.Maximized
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub OnResetFirstWeek()
        ShowTypeSelectDialog(True)
    End Sub

    ''' <summary>
    ''' Sets the global mode from the selected option and then either reloads this form or switches
    ''' to another form type. resetToFirstWeek applies only when type 1 is kept.
    ''' </summary>
    Private Sub ShowTypeSelectDialog(ByVal resetToFirstWeek As Boolean)
        Try
            Using dlg As New WeeklyTypeSelectForm()
                dlg.SelectedType = WeeklyTypeSelectForm.GetSavedType(tyear, hakki, thak, tban)
                ' A saved type below 1 (for example, none stored yet) defaults the dialog to type
                ' 1, the horizontal form.
                If dlg.SelectedType < 1 Then dlg.SelectedType = 1
                dlg.SelectedOption = WeeklyTypeSelectForm.GetSavedOption(tyear, hakki, thak, tban)
                ' If the dialog is cancelled, neither the mode nor the display changes.
                If dlg.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then Return
                ' 선택된 설정(기존형태/자신의형태)을 전역 모드에 반영
                WeeklyMode.Set기존형태(dlg.SelectedOption = 3)
                Update주안형태Button()
                Select Case dlg.SelectedType
                    Case 1
                        ' With resetToFirstWeek the week is set to 1 before reloading. Without it,
                        ' the current week is simply reloaded under the new mode.
                        If resetToFirstWeek Then currentWeek = 1
                        LoadWeekData()
                        UpdateDisplay()
                        footerLabel.Text = If(resetToFirstWeek,
                            "  ✓ 1주차로 이동 (가로형 유지, " & WeeklyMode.ModeName() & ")",
                            "  ✓ 형태 설정 저장 — 가로형, " & WeeklyMode.ModeName())
                    Case Else
                        SwitchToType(dlg.SelectedType)
                End Select
            End Using
        Catch ex As Exception
            footerLabel.Text = "  ⚠ 형태선택 오류: " & ex.Message
        End Try
    End Sub

#Region "주차별 책정보"

    ''' <summary>
    ''' The registry key is built from tyear, hakki, thak and currentWeek. Call this before
    ''' currentWeek changes, or the text is stored under the new week.
    ''' </summary>
    Private Sub SaveBookOfWeek()
        Try
            Dim key As String = String.Format("Software\LanlenixInfo\LanlenixTogether\주안책\{0}_{1}_{2}_{3}", tyear, hakki, thak, currentWeek)
            ' If() turns a Nothing Text into an empty string, so SetValue always gets a string.
            Microsoft.Win32.Registry.SetValue("HKEY_CURRENT_USER\" & key, "책", If(txtBookOfWeek.Text, ""))
        Catch ex As Exception
        End Try
    End Sub

    Private Sub LoadBookOfWeek()
        Try
            Dim key As String = String.Format("Software\LanlenixInfo\LanlenixTogether\주안책\{0}_{1}_{2}_{3}", tyear, hakki, thak, currentWeek)
            ' GetValue returns "" when only the value is missing, but Nothing when the whole key
            ' is missing. The next line handles both.
            Dim v As Object = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\" & key, "책", "")
            txtBookOfWeek.Text = If(v IsNot Nothing, v.ToString(), "")
        Catch ex As Exception
            txtBookOfWeek.Text = ""
        End Try
    End Sub

#Region "주차별 다짐"

    ''' <summary>
    ''' Uses the same key scheme as SaveBookOfWeek under a separate branch, so it has the same rule
    ''' about calling it before currentWeek changes.
    ''' </summary>
    Private Sub SaveDajim()
        Try
            Dim key As String = String.Format("Software\LanlenixInfo\LanlenixTogether\주안다짐\{0}_{1}_{2}_{3}", tyear, hakki, thak, currentWeek)
            Microsoft.Win32.Registry.SetValue("HKEY_CURRENT_USER\" & key, "다짐", If(txtDajim.Text, ""))
        Catch ex As Exception
        End Try
    End Sub

    Private Sub LoadDajim()
        Try
            Dim key As String = String.Format("Software\LanlenixInfo\LanlenixTogether\주안다짐\{0}_{1}_{2}_{3}", tyear, hakki, thak, currentWeek)
            Dim v As Object = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\" & key, "다짐", "")
            txtDajim.Text = If(v IsNot Nothing, v.ToString(), "")
        Catch ex As Exception
            txtDajim.Text = ""
        End Try
    End Sub

#End Region

#Region "특별콘텐츠 자동 추가 (단원 지도의 도덕 월간방 교사의말에서 자동)"

    ''' <summary>
    ''' Writes fixed sample footer text for the current week only when the week has no row, or its
    ''' 비고 and 가정통신 are both empty. Existing content is never overwritten.
    ''' </summary>
    Private Sub EnsureFooterSampleData()
        Try
            Dim row As DataRow = LanleNixDb.Get주간정보(thak, tban, hakki, tyear, currentWeek)
            If row IsNot Nothing Then
                ' A null database column is DBNull rather than Nothing, and its ToString yields
                ' "", so a null column counts as empty.
                Dim note As String = If(row("비고"), "").ToString()
                Dim homeNotice As String = If(row("가정통신"), "").ToString()
                If note.Length > 0 OrElse homeNotice.Length > 0 Then Return
            End If
            LanleNixDb.Save주간정보(thak, tban, hakki, tyear, currentWeek,
                "4월 현장체험학습 안내장을 배부합니다. 참가동의서를 4/18(금)까지 제출해주세요.",
                "낮말은 새가 듣고 밤말은 쥐가 듣는다",
                "學 (배울 학) / 習 (익힐 습) / 友 (벗 우) / 情 (뜻 정)",
                "나는 무엇일까요? 다리가 네 개인데 걸을 수 없어요. (정답: 책상)",
                "작은 일에도 최선을 다하는 사람이 큰 일도 해낼 수 있다.",
                "")
        Catch ex As Exception
            Debug.WriteLine("EnsureFooterSampleData: " & ex.Message)
        End Try
    End Sub

#End Region

#End Region

#Region " Ribbon 메뉴 클릭"

    Private Sub OnPrintPreviewClick(sender As Object, e As EventArgs)
        Try
            ' 문서형(밑줄 셀) — 새 빌더를 우선합니다. 실패 시 격자형으로 대체합니다.
            Dim html As String = 문서미리보기HTML()
            ' 문서미리보기HTML returns the path of a written HTML file, or "" when the document has no
            ' lines or its build fails. Only then is the grid-style version used.
            If html = "" Then html = BuildPreviewHtml()
            Using frm As New WeeklyPrintPreviewForm(thak & "학년 " & tban & "반 주간학습안내 (" & 표시주차(currentWeek) & "주) — 출력 미리보기", html)
                ' The preview dialog gets callbacks instead of results. 공식문서만들기 runs only when the
                ' user picks HWP (False) or DOCX (True) inside the dialog.
                frm.MakeHwp = Function() 공식문서만들기(False)
                frm.MakeDocx = Function() 공식문서만들기(True)
                frm.RunWeb = Sub() OnWebPageExportClick(Nothing, EventArgs.Empty)
                Dim host As New PreviewHost With {.PreviewForm = frm}
                frm.OpenStyleConfig = AddressOf host.ShowStyleDialog
                ' 대화상자 안에서 바로 고쳤을 때 문서 HTML을 다시 받습니다.
                frm.RefreshHtml = Function() 문서미리보기HTML()
                frm.ShowDialog(Me)
            End Using
        Catch ex As Exception
            EduMsg.Show("출력 미리보기 오류: " & ex.Message, "출력", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub OnHwpExportClick(sender As Object, e As EventArgs)
        Try
            ' An empty path means no document was produced, so the user is told there is nothing
            ' to convert.
            Dim path As String = 공식문서만들기(False)
            If path = "" Then
                EduMsg.Show("한글로 옮길 내용이 없습니다.", "한글변환", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            ' The file opens through its shell association. If opening fails, the error is ignored
            ' and the export still counts as done.
            Try : Process.Start(New ProcessStartInfo(path) With {.UseShellExecute = True}) : Catch : End Try
        Catch ex As Exception
            EduMsg.Show("HWP 변환 오류: " & ex.Message, "한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region " 출력 미리보기 (격자형 HTML)"

    ''' <summary>
    ''' 시트 컬럼 너비/색/경계가 그대로 보이게 (요일 옆 숫자 열만 제외)
    ''' HTML을 만듭니다.
    ''' </summary>
    Private Function BuildPreviewHtml() As String
        ' Returns "" when there is no sheet or when any step fails, which lets callers treat "" as
        ' "no preview".
        Try
            If fpSpread1 Is Nothing OrElse fpSpread1.Sheets.Count = 0 Then Return ""
            Dim sheet As SheetView = fpSpread1.ActiveSheet
            Dim path As String = IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp", "주간가로형미리보기.html")
            Dim col1Visible As Boolean = True
            Dim col2Visible As Boolean = True
            ' Columns 1 and 2 (the numbers beside the weekday) are hidden only while the HTML is
            ' built. Their earlier visibility is remembered; if it cannot be read, it defaults to
            ' True.
            Try
                col1Visible = sheet.Columns(1).Visible
                col2Visible = sheet.Columns(2).Visible
                sheet.Columns(1).Visible = False
                sheet.Columns(2).Visible = False
            Catch
            End Try
            Try
                Return Output.SpreadHtmlBuilder.Build(sheet,
                    thak & "학년 " & tban & "반 주간학습 가로형 (" & 표시주차(currentWeek) & "주)",
                    AppSettings.gSchool & "   ·   " & tyear & "학년도",
                    path, "", "", True)
            Finally
                ' Runs in Finally, so the columns are restored even when Build throws.
                Try
                    sheet.Columns(1).Visible = col1Visible
                    sheet.Columns(2).Visible = col2Visible
                Catch
                End Try
            End Try
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Uses the same order as the print preview: the document-style output first, then the
    ''' grid-style output.
    ''' </summary>
    Friend Function BuildPreviewForVerify() As String
        Dim html As String = 문서미리보기HTML()
        If html <> "" Then
            Return html
        Else
            Return BuildPreviewHtml()
        End If
    End Function

    ''' <summary>문서형 미리보기 HTML — 새 빌더(WeeklyHorizDoc)로 그립니다.</summary>
    Private Function 문서미리보기HTML() As String
        Try
            Dim doc = 새문서줄들()
            ' An empty line list returns "" so callers fall back to the grid preview.
            If doc.Count = 0 Then Return ""
            Dim html As String = Output.WeeklyHorizDoc.Build(doc, 새문서만들기())
            If html = "" Then Return ""
            Dim path As String = IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp", "주간가로형문서미리보기.html")
            Try : IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(path)) : Catch : End Try
            ' UTF8Encoding(True) writes a byte-order mark. The same temp file is overwritten on
            ' each call, and the path is returned instead of the HTML.
            IO.File.WriteAllText(path, html, New System.Text.UTF8Encoding(True))
            Return path
        Catch
            Return ""
        End Try
    End Function

#End Region

#Region " 단원 타이틀 셀 각각 (첫 번째 '+' 누르면 아래로 전개, '-' 누르면 접기)"

#End Region

#Region "주간학습안내 "

    ''' <summary>
    ''' Writes val into column 9 of sheet row 2, saves that row, then moves one week forward and
    ''' back. It reports the cell text after input, on the next week and after returning. The form
    ''' is left on the week reached by the navigation.
    ''' </summary>
    Public Function MaterialRoundTripTest(ByVal wk As Integer, ByVal val As String) As String
        Dim sb As New System.Text.StringBuilder()
        Try
            currentWeek = wk
            LoadWeekData()
            UpdateDisplay()
            Dim sheet As SheetView = fpSpread1.ActiveSheet
            Dim row As Integer = 2
            sheet.Cells(row, 9).Value = val
            SaveCellRowToDb(0, 1, row)
            sb.Append("입력후=" & SafeCellText(sheet, row, 9))
            NavigateWeek(1)
            sb.Append(" | 다음주(" & currentWeek & ")=" & SafeCellText(fpSpread1.ActiveSheet, row, 9))
            NavigateWeek(-1)
            sb.Append(" | 복귀(" & currentWeek & ")=" & SafeCellText(fpSpread1.ActiveSheet, row, 9))
        Catch ex As Exception
            sb.Append(" 오류:" & ex.Message)
        End Try
        Return sb.ToString()
    End Function

    Public Function GajeongToggleTest() As String
        Try
            Dim sheet As SheetView = fpSpread1.ActiveSheet
            ' Day rows begin at row 2 with periodsPerDay rows for each of five days, and the
            ' footer rows follow them. With periodsPerDay = 6, the footer starts at row 32, offset
            ' by FOOT_GAJEONG.
            Dim row As Integer = 2 + periodsPerDay * 5 + FOOT_GAJEONG
            Dim firstHeight As Single = sheet.Rows(row).Height
            ' The block is toggled twice, so the report shows the first row's height before, after
            ' one press and after a second press.
            ToggleGajeongBlock(sheet, Nothing)
            Dim onceHeight As Single = sheet.Rows(row).Height
            ToggleGajeongBlock(sheet, Nothing)
            Dim twiceHeight As Single = sheet.Rows(row).Height
            Return String.Format("첫행높이: 처음={0} 1회누름={1} 2회누름={2}", firstHeight, onceHeight, twiceHeight)
        Catch ex As Exception
            Return "오류:" & ex.Message
        End Try
    End Function

    Public Function MaterialScanAllWeeks() As String
        Dim sb As New System.Text.StringBuilder()
        Try
            ' Stops at semEndWeek - 1 because every week is compared after a NavigateWeek(1) round
            ' trip. Only weeks whose day snapshots change are reported.
            For wk As Integer = semStartWeek To semEndWeek - 1
                currentWeek = wk
                LoadWeekData()
                UpdateDisplay()
                Dim before As String() = SnapshotMaterials()
                NavigateWeek(1)
                NavigateWeek(-1)
                Dim after As String() = SnapshotMaterials()
                For d As Integer = 0 To 4
                    If before(d) <> after(d) Then sb.AppendLine("주" & wk & " 요일" & d & ": [" & before(d) & "] → [" & after(d) & "]")
                Next
            Next
            If sb.Length = 0 Then sb.Append("전 주차 왕복 변화 없음(" & semStartWeek & "~" & semEndWeek & ")")
        Catch ex As Exception
            sb.Append(" 오류:" & ex.Message)
        End Try
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Reads column 9 of the first row of each weekday. Day d starts at 2 + d × periodsPerDay; with
    ''' 6 periods, days 0–4 are rows 2, 8, 14, 20, 26.
    ''' </summary>
    Private Function SnapshotMaterials() As String()
        Dim result(4) As String
        Dim sheet As SheetView = fpSpread1.ActiveSheet
        For d As Integer = 0 To 4
            result(d) = SafeCellText(sheet, 2 + d * periodsPerDay, 9)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Weeks below 1 are ignored, and the form keeps its current week.
    ''' </summary>
    Friend Sub GoToWeekForTest(ByVal wk As Integer)
        If wk < 1 Then Return
        currentWeek = wk
        LoadWeekData()
        UpdateDisplay()
    End Sub

    Public Sub ExportHwpForTest(Optional ByVal weekOverride As Integer = 0, Optional ByVal separateUnit As Boolean = False)
        ' The default of 0 keeps the current week without reloading.
        If weekOverride >= 1 Then
            currentWeek = weekOverride
            LoadWeekData()
            UpdateDisplay()
        End If
        ' The field stays set after this call, so later exports use the same choice.
        _단원명분리출력 = separateUnit
        Dim exporter As WeeklyHorizHwpExporter = NewExporter()
        exporter.Export(False, True, False)
    End Sub

    Private Sub OnContextFooterSlots(sender As Object, e As EventArgs)
        Try
            Using dlg As New FooterSlotConfigForm(footerSlots)
                ' Cancel leaves footerSlots, the stored setting, the grid and the menu buttons
                ' unchanged.
                If dlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                    footerSlots = dlg.SelectedSlots
                    SaveFooterSlots(footerSlots)
                    ' The grid is rebuilt before the menu buttons so both reflect the newly saved
                    ' slots.
                    BuildGrid()
                    RebuildMenuButtons()
                End If
            End Using
        Catch ex As Exception
            EduMsg.Show("분류 설정 오류: " & ex.Message, "표시 분류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub OnContextFooterManage(sender As Object, e As EventArgs)
        Try
            Using dlg As New FooterContentManageForm()
                dlg.ShowDialog(Me)
            End Using
            ' Footer data is reloaded whatever the dialog returned. A failure here is ignored so
            ' the manage dialog closes without an error message.
            Try
                LoadFooterData(fpSpread1.ActiveSheet)
            Catch
            End Try
        Catch ex As Exception
            EduMsg.Show("특별콘텐츠 관리 오류: " & ex.Message, "특별콘텐츠 관리", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub OnContextWebUpload(sender As Object, e As EventArgs)
        Try
            Dim exporter As WeeklyHorizHwpExporter = NewExporter()
            exporter.Export(False, False, False)
            ' The upload relies on the exporter having written a PDF. An empty path or a missing
            ' file stops it before any web call is made.
            Dim pdfPath As String = exporter.LastPdfPath
            If pdfPath = "" OrElse Not IO.File.Exists(pdfPath) Then
                EduMsg.Show("PDF 생성에 실패하여 웹 업로드를 건너뜁니다.", "웹에 올리기", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            Dim msg As String = LanleNixWebApi.SaveWeeklyToWeb(thak, tban, hakki, tyear, currentWeek, pdfPath, "가로형")
            ' The service's message is shown as information, whatever its content.
            EduMsg.Show(msg, "웹에 올리기", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            EduMsg.Show("웹에 올리기 오류: " & ex.Message, "웹에 올리기", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub OnWebPageExportClick(sender As Object, e As EventArgs)
        Dim url As String = ""
        Me.Cursor = Cursors.WaitCursor
        Try
            ' The wait cursor is restored in Finally even if the export throws. An empty url means
            ' the failure was already reported, so the handler returns quietly.
            url = ExportWebPage(False)
        Finally
            Me.Cursor = Cursors.Default
        End Try
        If url = "" Then Return
        Try
            ' Clipboard errors are ignored; the address is still shown in footerLabel and the
            ' message box.
            Clipboard.SetText(url)
        Catch
        End Try
        footerLabel.Text = "  ✓ 웹페이지 주소 복사됨: " & url
        Try
            Process.Start(New ProcessStartInfo(url) With {.UseShellExecute = True})
        Catch
        End Try
        EduMsg.Show("웹페이지를 만들었습니다 — 주소가 복사됐습니다." & vbCrLf & url, "웹페이지 링크", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Needs a registered school name, then gets a pair of addresses for this class and week. The
    ''' HTML is uploaded to Item1 and Item2 is returned for the user. silent hides the dialogs, but
    ''' footerLabel is still set when an exception occurs.
    ''' </summary>
    Private Function ExportWebPage(Optional ByVal silent As Boolean = False) As String
        Try
            Dim school As String = If(AppSettings.gSchool, "").Trim()
            Dim city As String = If(AppSettings.gCity, "").Trim()
            ' An empty school name or "quarivio" counts as not registered.
            If school = "" OrElse school = "quarivio" Then
                If Not silent Then EduMsg.Show("학교 등록 후 사용할 수 있습니다. (시작화면에서 학교 등록)", "웹페이지 링크", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return ""
            End If
            ' Nothing means the server could not be reached, which is reported separately from an
            ' upload failure.
            Dim urls As Tuple(Of String, String) = EduApiClient.GetWeeklyPageUrls(city, school, tyear, thak, tban, currentWeek)
            If urls Is Nothing Then
                If Not silent Then EduMsg.Show("서버 연결에 실패했습니다. 잠시 후 다시 시도해 주세요.", "웹페이지 링크", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return ""
            End If
            Dim html As String = WeeklyWebExporter.BuildHtml(BuildWebPageData())
            If Not EduApiClient.UploadWeeklyHtml(urls.Item1, html) Then
                If Not silent Then EduMsg.Show("웹페이지 올리기에 실패했습니다. 잠시 후 다시 시도해 주세요.", "웹페이지 링크", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return ""
            End If
            Return urls.Item2
        Catch ex As Exception
            footerLabel.Text = "  ⚠ 웹페이지 생성 오류: " & ex.Message
            Return ""
        End Try
    End Function

#End Region

#Region "수위치표 "

#End Region

#End Region

End Class
End Namespace
