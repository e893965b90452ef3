' Handles once-only work when the form first appears and styles its spreadsheet and buttons. Each
' Shown handler checks and sets its own flag, so it does its work only once per form. These
' handlers run an entry check that can send the user to a timetable window, step through subject
' tabs when an environment variable asks for it, reopen the related-area panel from a registry
' setting, and start a background grade auto-fill. The auto-fill is deduplicated by a grade|year
' key in the shared _autoFillRunning set. ReloadIfCurrentSubjectFilled reloads the current subject
' only when the fill covered it and no edit or load is in progress.
Imports DevExpress.WindowsMailClient.Win.Core.EDU
Imports DevExpress.WindowsMailClient.Win.Forms
Imports DevExpress.XtraEditors
Imports FarPoint.Win.Spread
Namespace Forms


Partial Public Class EduCurriculumEditForm
    Inherits EduXtraForm

    ' 스프레드 행 높이 / 헤더 / 격자선 / 테두리 / 데이터 배경 정규화
    Private Sub ApplyVb6RowHeights()
        ' Nothing to style without a sheet, so the method leaves all rows as they are.
        If fpSpread Is Nothing OrElse fpSpread.Sheets.Count = 0 Then Exit Sub
        Dim sv As SheetView = fpSpread.ActiveSheet

        Try

            ' 헤더행(1행)/1행 높이
            If sv.ColumnHeader.RowCount = 1 Then sv.ColumnHeader.Rows(0).Height = 32.866665F
            ' Row 0 keeps its own height; the data-row loop below starts at 1, so it does not
            ' overwrite this.
            If sv.RowCount > 0 Then sv.Rows(0).Height = 26.666666F

            ' 헤더 전체를 블루(47,111,180)로
            ' 명시 지정 (배경 + 글자색 흰색 + 굵은 글꼴 + 중앙정렬)
            Try
                Dim blue As Color = Color.FromArgb(47, 111, 180)
                ' One Font instance is created per call and shared by every header cell.
                Dim headFont As New Font("맑은 고딕", 9.0F, FontStyle.Bold)
                For hr As Integer = 0 To sv.ColumnHeader.RowCount - 1
                    For hc As Integer = 0 To sv.ColumnCount - 1
                        With sv.ColumnHeader.Cells(hr, hc)
                            .BackColor = blue
                            .ForeColor = Color.White
                            .Font = headFont
                            .HorizontalAlignment = CellHorizontalAlignment.Center
                            .VerticalAlignment = CellVerticalAlignment.Center
                        End With
                    Next
                Next
            Catch
            End Try

            ' 데이터 행 높이 29
            Dim dataRowHeight As Single = 29.0!
            For r As Integer = 1 To sv.RowCount - 1
                sv.Rows(r).Height = dataRowHeight
            Next

            ' 1학기/2학기 전환용 숨김 행 다시 적용
            For Each hr In semHiddenRows
                Try
                    ' Heights were just reset, so rows hidden for the semester switch are hidden
                    ' again here; row 0 and out-of-range indexes are skipped.
                    If hr >= 1 AndAlso hr < sv.RowCount Then sv.Rows(hr).Visible = False
                Catch
                End Try
            Next

            ' 격자선 회색
            Try
                sv.HorizontalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.Flat, Color.FromArgb(211, 211, 211))
                sv.VerticalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.Flat, Color.FromArgb(211, 211, 211))
            Catch
            End Try

            ' 테두리 제거 / 투명하거나 밝은 무채색 데이터 배경은 시트 기본 배경색으로 정규화
            Dim v6NoBorder As New FarPoint.Win.LineBorder(Color.Empty, 0)
            For r As Integer = 0 To sv.RowCount - 1
                For c As Integer = 0 To sv.ColumnCount - 1
                    ' Each cell has its own Try, so one failing cell does not stop the rest of the
                    ' sheet.
                    Try
                        sv.Cells(r, c).Border = v6NoBorder
                        ' Row 0 keeps its background; only data rows are normalized.
                        If r >= 1 Then
                            Dim bc As Color = sv.Cells(r, c).BackColor
                            Dim mxV6 As Integer = Math.Max(CInt(bc.R), Math.Max(CInt(bc.G), CInt(bc.B)))
                            Dim mnV6 As Integer = Math.Min(CInt(bc.R), Math.Min(CInt(bc.G), CInt(bc.B)))
                            ' Transparent colours and pale near-gray colours become clrSheetBg.
                            ' For example, (245,245,240) has max 245 and spread 5, so it is
                            ' replaced, while (200,150,150) has spread 50 and is kept.
                            If bc.A = 0 OrElse (mxV6 >= 200 AndAlso (mxV6 - mnV6) <= 10) Then
                                sv.Cells(r, c).BackColor = clrSheetBg
                            End If
                        End If
                    Catch
                    End Try
                Next
            Next

        Catch
        End Try
    End Sub

    Private Sub Edu_EntryGuardOnShown(sender As Object, e As EventArgs) Handles Me.Shown
        ' 들어오기 검사 (화면에 나타난 뒤 1회): 반/담임
        ' 이관이 이뤄지지 않은 상태로 직접 들어온 경우 → 해당 시간표 창으로 보냄.
        If _entryGuardDone Then Return
        ' The flag is set before the check, so a failed or skipped check is not retried;
        ' EASYEDU_130TEST=1 bypasses the check entirely.
        _entryGuardDone = True
        If Environment.GetEnvironmentVariable("EASYEDU_130TEST") = "1" Then Return
        TimeLog("Shown> 들어오기 검사 시작")
        Try
            ' Only the two listed results open a timetable window, passing Me; any other result
            ' leaves this form as it is, and exceptions are swallowed so the form stays open.
            Select Case Modules.Curriculum.CurriculumEntryGuard.CheckHomeroom(thak, tban, hakki, tyear)
                Case Modules.Curriculum.CurriculumEntryGuard.GuardResult.연간시간표로
                    Utils.창관리.하나만열기(GetType(YearTimetableForm), Function() New YearTimetableForm(), Me)
                Case Modules.Curriculum.CurriculumEntryGuard.GuardResult.기본시간표로
                    Utils.창관리.하나만열기(GetType(BasicTimetableForm), Function() New BasicTimetableForm(), Me)
            End Select
        Catch
        End Try
        TimeLog("Shown> 들어오기 검사 끝")
    End Sub

    Private Sub Edu_FlickerDriveOnShown(sender As Object, e As EventArgs) Handles Me.Shown
        ' EASYEDU_130FLICKERTABS 설정 시 지정한 과목탭을 짧은 간격으로 한 바퀴 순회한다.
        If Not _flickerOn OrElse _flickerDriveDone Then Return
        _flickerDriveDone = True
        Dim flickSpec As String = Environment.GetEnvironmentVariable("EASYEDU_130FLICKERTABS")
        If String.IsNullOrWhiteSpace(flickSpec) Then Return
        ' Empty and whitespace-only entries are dropped, so "A, B,,C" gives three tab names.
        Dim flickTabs() As String = flickSpec.Split(","c).Select(Function(x) x.Trim()).Where(Function(x) x <> "").ToArray()
        If flickTabs.Length = 0 Then Return
        Dim flickIdx As Integer = 0
        ' The first tab is selected on the first tick, 1800 ms after start, not at once.
        Dim flickTimer As New System.Windows.Forms.Timer With {.Interval = 1800}
        AddHandler flickTimer.Tick,
            Sub(fs, fe)
                ' The lambda captures flickIdx, so with three tabs the fourth tick stops and
                ' disposes the timer.
                If flickIdx >= flickTabs.Length Then
                    flickTimer.Stop() : flickTimer.Dispose() : Return
                End If
                SelectSubjectTab(flickTabs(flickIdx))
                flickIdx += 1
            End Sub
        flickTimer.Start()
    End Sub

    ' 관련영역 시수(우측 패널): 저장된 설정(기본 열림)에 따라 창이 나타난 뒤 1회 연다.
    Private Sub Edu_RestoreRelPanelOnShown(sender As Object, e As EventArgs) Handles Me.Shown
        ' In 간편고정 mode nothing is marked; a view-only form is marked restored but opens no panel.
        If relPanelRestored OrElse _간편고정 Then Return
        relPanelRestored = True
        If isViewOnly Then Return
        Try
            ' The default of 1 means a missing value opens the panel; only a stored 0 keeps it
            ' closed, and a value CInt cannot convert is caught, leaving it closed.
            Dim rv = My.Computer.Registry.GetValue(
                "HKEY_CURRENT_USER\" & AppSettings.RegRoot & "\FormSettings", "EduRelOpen", 1)
            Dim show As Boolean = rv Is Nothing OrElse CInt(rv) <> 0
            If Not show Then Return
            TimeLog("Shown> 관련영역 시수 패널 열기 시작")
            ' Checking the box is preferred because its handler opens the panel; otherwise the
            ' button handler runs only if no live relAreaForm exists.
            If chk관련영역시수 IsNot Nothing Then
                chk관련영역시수.Checked = True  ' 체크→OnRelAreaCheckChanged
            ElseIf relAreaForm Is Nothing OrElse relAreaForm.IsDisposed Then
                btn관련영역현황_Click(Nothing, EventArgs.Empty)
            End If
            TimeLog("Shown> 관련영역 시수 패널 열기 끝")
        Catch
        End Try
    End Sub

    ' 창 첫 오픈(Shown) 직후 학년 자료 자동 채우기를 백그라운드로 시작 (학년/연도별 중복 실행 방지)
    Private Sub Edu_AutoFillOnShown(sender As Object, e As EventArgs) Handles Me.Shown
        If _autoFillStarted Then Return
        _autoFillStarted = True
        Dim gradeN As Integer = thak
        Dim yr As String = tyear
        ' The key joins grade and year, so grade 3 with year Y becomes "3|Y"; another window with
        ' the same key finds it in the set and skips.
        Dim mkey As String = gradeN & "|" & yr
        ' _autoFillRunning is locked because background tasks remove keys from it concurrently.
        SyncLock _autoFillRunning
            ' Returning here still leaves _autoFillStarted set, so this form will not try again.
            If _autoFillRunning.Contains(mkey) Then Return
            _autoFillRunning.Add(mkey)
        End SyncLock
        Task.Run(Sub()
                     Try
                         Dim job As New AutoFillJob With {.Grade = gradeN, .Category = yr, .Key = mkey, .Owner = Me} : job.FillGradeInBackground()
                     Catch
                     Finally
                         ' Removal in Finally frees the key even when the job throws, so a later
                         ' window can fill the same grade again.
                         SyncLock _autoFillRunning
                             _autoFillRunning.Remove(mkey)
                         End SyncLock
                     End Try
                 End Sub)
    End Sub

    ' 자동 채움 결과에 현재 과목/학기가 있으면 해당 과목만 LoadSubjectData 로 리로드한다.
    ' 편집 중(isDirty)이거나 로딩 중이면 건드리지 않음.
    Private Sub ReloadIfCurrentSubjectFilled(filled As List(Of Tuple(Of String, String)))
        Try
            If Me.IsDisposed OrElse isDirty OrElse isLoading Then Return
            ' Any hakki containing "1" maps to the first-semester label; every other value maps to
            ' the second.
            Dim hkLive As String = If(hakki.Contains("1"), "1학기", "2학기")
            ' Each tuple pairs a subject name with a semester label, and both must match the live
            ' values.
            If Not filled.Any(Function(f) f.Item1 = currentSubject AndAlso f.Item2 = hkLive) Then Return
            ' isLoading is raised so that a reload arriving during this one returns early, and
            ' Finally always clears it.
            isLoading = True
            Try
                LoadSubjectData(currentSubject)
            Finally
                isLoading = False
            End Try
        Catch ex As Exception
            Debug.WriteLine("자동 채움 리로드 실패(무시): " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Declared WithEvents so that Handles clauses can attach to these controls.
    ''' </summary>
    Private WithEvents btnAI생성 As SimpleButton
    Private WithEvents btn편성참고 As SimpleButton
    Private WithEvents btn관련영역추천 As SimpleButton
    Private WithEvents btn관련영역일괄 As SimpleButton
    Private WithEvents btn이름정리 As SimpleButton
    Private WithEvents chk관련영역시수 As CheckBox
    Private WithEvents btn차시정렬 As SimpleButton
    Private WithEvents btn과목공유 As SimpleButton

    Private WithEvents toolCollapseBtn As SimpleButton
    Private WithEvents btn도구토글 As SimpleButton


    Private Sub RoundControl(c As Control, radius As Integer)
        Try
            If c Is Nothing OrElse c.Width <= 4 OrElse c.Height <= 4 Then Return
            ' The corner diameter is capped by the smaller side: radius 8 on 80x30 gives 16, and
            ' on 10x6 it gives 6.
            Dim d As Integer = Math.Min(radius * 2, Math.Min(c.Width, c.Height))
            Dim oldRegion As Region = c.Region
            Using p As New System.Drawing.Drawing2D.GraphicsPath()
                p.AddArc(0, 0, d, d, 180, 90)
                ' The -1 keeps the right and bottom arcs inside the control's pixel bounds.
                p.AddArc(c.Width - d - 1, 0, d, d, 270, 90)
                p.AddArc(c.Width - d - 1, c.Height - d - 1, d, d, 0, 90)
                p.AddArc(0, c.Height - d - 1, d, d, 90, 90)
                p.CloseFigure()
                c.Region = New Region(p)
            End Using
            ' The previous Region is disposed only after the new one is assigned.
            If oldRegion IsNot Nothing Then oldRegion.Dispose()
        Catch
        End Try
    End Sub

    Private Sub StyleHeaderButtons()
        ' 상단 버튼 = 파스텔 블루 호버 + 둥근 모서리
        For Each b In {btn1학기, btn2학기, btn새창, btn다른학교자료, btn검인정설정, btn연간시간표, btn학년행사, btnPubBasic}
            ' A Try per button means a button that fails to style is skipped without affecting the
            ' others.
            Try
                b.ButtonStyle = Global.DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
                RoundControl(b, 8)
                SetHover(b, Color.FromArgb(228, 238, 248), Color.FromArgb(47, 111, 180))
            Catch
            End Try
        Next
        ' 과목명 탭 버튼 호버 색
        For Each t As Control In subjectTabPanel.Controls
            ' Only SimpleButton children of the tab panel get the hover colours; other controls
            ' are ignored.
            Dim b = TryCast(t, SimpleButton)
            If b IsNot Nothing Then SetHover(b, Color.FromArgb(225, 236, 250), Color.FromArgb(70, 84, 110))
        Next
    End Sub

End Class
End Namespace
