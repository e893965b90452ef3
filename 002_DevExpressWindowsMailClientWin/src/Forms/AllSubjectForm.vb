' Builds a per-week progress table for every subject from a spreadsheet template, using the annual
' timetable and the stored curriculum rows for the selected values of thak, tban and hakki. The
' constructor sets up the header button, both combo boxes and the labels, then calls
' LoadAllSubjectData, and each combo change calls it again. LoadAllSubjectData reads the timetable
' weeks and writes one block of rows per week. It then matches the lessons of each subject, in
' order, to curriculum rows from LoadCurriculumRows and writes per-week contents, counts, running
' totals, event notes and a summary row. SV, GC and MC are bounds-checked helpers that write
' cells, read cells and read curriculum cell arrays.
Imports DevExpress.XtraEditors
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Public Class AllSubjectForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Native DWM call used only by the constructor; its return value is ignored and any failure is
    ''' swallowed there.
    ''' </summary>
    <DllImport("dwmapi.dll")>
    Private Shared Function DwmSetWindowAttribute(hwnd As IntPtr, attr As Integer, ByRef attrValue As Integer, attrSize As Integer) As Integer
    End Function

    ''' <summary>
    ''' thak is always at least 1: the constructor clamps the setting, and the combo handler sets it
    ''' to the selected index plus 1, so it ranges from 1 to 6.
    ''' </summary>
    Private thak As Integer = 1
    ''' <summary>
    ''' tban is only read for labels and for the timetable query, and the constructor clamps it to
    ''' at least 1.
    ''' </summary>
    Private tban As Integer = 1
    ''' <summary>
    ''' hakki must equal one of the semester combo items, because the combo handler replaces it with
    ''' the selected item's text.
    ''' </summary>
    Private hakki As String = "1학기"
    ''' <summary>
    ''' tyear is fixed when the form is created and is used for every database query and label.
    ''' </summary>
    Private tyear As String = AppSettings.gYear
    ''' <summary>
    ''' Root folder that holds the template subfolder used by LoadAllSubjectData.
    ''' </summary>
    Private ReadOnly basePath As String = AppSettings.GetBasePath()
    Private ReadOnly clrBlue As Color = Color.FromArgb(41, 171, 226)

    Public Sub New()
        InitializeComponent()

        ' EasyEdu 아이콘 적용
        Try
            ' Picks the first embedded resource whose name ends with the icon file name; if none
            ' matches or loading fails, the form keeps its default icon.
            Dim asm = System.Reflection.Assembly.GetExecutingAssembly()
            For Each rn In asm.GetManifestResourceNames()
                If rn.EndsWith("EasyEdu.ico") Then
                    Using s = asm.GetManifestResourceStream(rn)
                        Me.Icon = New Icon(s)
                    End Using
                    Exit For
                End If
            Next
        Catch
        End Try

        ' Windows 11 타이틀바 색상 통일
        Try
            ' Each attribute value is passed as a 4-byte integer by reference; on systems without
            ' these attributes the call fails quietly and the default title bar stays.
            Dim h As IntPtr = Me.Handle
            Dim attrCaption As Integer = 35
            DwmSetWindowAttribute(h, attrCaption, EasyEduColors.HeaderCaptionRef, 4)
            Dim mTextW As Integer = &HFFFFFF
            DwmSetWindowAttribute(Me.Handle, 36, mTextW, 4)
        Catch
        End Try

        ' --- [ini 파일에서 학년/반 읽기] ---
        thak = Math.Max(1, AppSettings.gHaknyun)
        ' The settings may hold 0 or less, and the combo index below is thak - 1, so the clamp
        ' keeps that index from being negative.
        tban = Math.Max(1, AppSettings.gBan)

        ' --- [헤더 닫기 버튼 (파란색 원형)] ---
        CreateCircleBtn("닫기", -35, clrBlue, Color.White, Sub() Me.Close())

        ' --- [학년 콤보 생성 및 이벤트 연결] ---
        Dim cboThak As New ComboBoxEdit()
        cboThak.Location = New Point(10, 11)
        cboThak.Size = New Size(70, 28)
        cboThak.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        cboThak.Properties.Items.AddRange({"1학년", "2학년", "3학년", "4학년", "5학년", "6학년"})
        ' Assigned before the handler is attached, so this selection does not trigger a load; the
        ' explicit load at the end of the constructor covers it.
        cboThak.SelectedIndex = thak - 1
        ' Each grade change rebuilds the whole sheet from the template, because the subject list,
        ' column layout and template file all depend on thak.
        AddHandler cboThak.SelectedIndexChanged, Sub()
                                                     thak = cboThak.SelectedIndex + 1
                                                     LoadAllSubjectData()
                                                 End Sub
        checkPanel.Controls.Add(cboThak)


        ' cboSemester is created elsewhere; only its position and items are set here.
        cboSemester.Location = New Point(85, 11)

        cboSemester.Properties.Items.AddRange({"1학기", "2학기"})
        cboSemester.SelectedIndex = 0
        ' EditValue holds the selected item text, for example "2학기", and the data queries use it
        ' directly as hakki.
        AddHandler cboSemester.SelectedIndexChanged, Sub()
                                                         hakki = CStr(cboSemester.EditValue)
                                                         LoadAllSubjectData()
                                                     End Sub

        ' Keeps hakki in step with index 0 chosen above, because the handler was attached after
        ' that selection and so never ran.
        hakki = "1학기"

        ' --- [info 레이블 갱신] ---
        UpdateInfo()

        ' --- [데이터 로드] ---
        LoadAllSubjectData()

        ' === [리사이즈 그립 추가] ===
        Utils.ResizeGripHelper.AddResizeGrip(Me, footerPanel)
    End Sub

    ''' <summary>
    ''' x is an offset from the header's current width, so a negative value places the button from
    ''' the right edge, and the right anchor keeps it there as the header resizes.
    ''' </summary>
    Private Sub CreateCircleBtn(text As String, x As Integer, bg As Color, fg As Color, action As Action)
        Dim btn As New SimpleButton() With {
            .Text = text,
            .Font = New Font("맑은 고딕", 8, FontStyle.Bold),
            .Size = New Size(45, 45),
            .Anchor = AnchorStyles.Top Or AnchorStyles.Right,
            .Location = New Point(headerPanel.Width + x, 8)
        }
        btn.Appearance.BackColor = bg
        btn.Appearance.ForeColor = fg
        btn.Appearance.Options.UseBackColor = True
        btn.Appearance.Options.UseForeColor = True
        btn.AppearanceHovered.BackColor = Color.FromArgb(200, 60, 60)
        btn.AppearanceHovered.ForeColor = Color.White
        btn.AppearanceHovered.Options.UseBackColor = True
        btn.AppearanceHovered.Options.UseForeColor = True
        btn.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder

        ' The 45 by 45 ellipse region clips the square button to a circle, so both drawing and
        ' clicks are limited to the circle.
        Dim gp As New System.Drawing.Drawing2D.GraphicsPath()
        gp.AddEllipse(0, 0, 45, 45)
        btn.Region = New Region(gp)
        btn.Cursor = Cursors.Hand

        ' With a null action the button is still shown but does nothing when clicked.
        If action IsNot Nothing Then
            AddHandler btn.Click, Sub() action.Invoke()
        End If

        headerPanel.Controls.Add(btn)
    End Sub

    ''' <summary>
    ''' Called at the start of every load, so the labels show the new selection even when the load
    ''' then fails or finds no data.
    ''' </summary>
    Private Sub UpdateInfo()
        infoLabel.Text = $"  {thak}학년 {AppSettings.반라벨(tban)} · {hakki} · 전과목진도표"
        footerLabel.Text = $"  EASYEDU 교육과정 {tyear}  |  {thak}학년 {tban}반"
    End Sub

    ' ===========================================================================
    '   과목 순서/열 매핑  (1~2학년 / 3학년 이상)
    ' ===========================================================================
    Private Function GetSubjectList() As SubjectDef()
        ' ACOL and SCOL are 1-based sheet columns for a subject's contents and lesson count, and
        ' callers subtract 1. For example, the first entry writes contents to column index 5 and
        ' counts to index 6. Grades below 3 use columns 6 to 21, and the rest use 6 to 31.
        If thak < 3 Then
            Return {
                New SubjectDef("국", "국어", 6, 7), New SubjectDef("수", "수학", 8, 9),
                New SubjectDef("바", "바생", 10, 11), New SubjectDef("슬", "슬생", 12, 13),
                New SubjectDef("즐", "즐생", 14, 15), New SubjectDef("종", "창체", 16, 17),
                New SubjectDef("통", "통합", 18, 19), New SubjectDef("학", "학교자율", 20, 21)
            }
        End If
        ' 3학년 이상
        Return {
            New SubjectDef("국", "국어", 6, 7), New SubjectDef("사", "사회", 8, 9),
            New SubjectDef("도", "도덕", 10, 11), New SubjectDef("수", "수학", 12, 13),
            New SubjectDef("과", "과학", 14, 15), New SubjectDef("실", "실과", 16, 17),
            New SubjectDef("체", "체육", 18, 19), New SubjectDef("음", "음악", 20, 21),
            New SubjectDef("미", "미술", 22, 23), New SubjectDef("영", "영어", 24, 25),
            New SubjectDef("종", "창체", 26, 27), New SubjectDef("통", "통합", 28, 29),
            New SubjectDef("학", "학교자율", 30, 31)
        }
    End Function

    ''' <summary>
    ''' Immutable-in-practice mapping of one subject code to its display name and its two adjacent
    ''' template columns.
    ''' </summary>
    Private Class SubjectDef
        Public Property Code As String
        Public Property Name As String
        ''' <summary>
        ''' SCOL is always ACOL + 1 in the lists above, and the running-total and summary code reads
        ''' only SCOL.
        ''' </summary>
        Public Property ACOL As Integer
        Public Property SCOL As Integer
        Public Sub New(code As String, name As String, acol As Integer, scol As Integer)
            Me.Code = code : Me.Name = name : Me.ACOL = acol : Me.SCOL = scol
        End Sub
    End Class

    ' ===========================================================================
    '   주 행 정보
    ' ===========================================================================
    Private Class WeekInfo
        ''' <summary>
        ''' Values are kept as strings because they go straight into cells through SV; an empty
        ''' string leaves the cell blank, for example a week with no counted hours.
        ''' </summary>
        Public Property WeekLabel As String = ""
        Public Property Gigan As String = ""
        Public Property Days As String = ""
        Public Property Hours As String = ""
        Public Property Month As String = ""
        Public Property StartNum As Integer = 0
        Public Property EndNum As Integer = 0
    End Class

    ''' <summary>
    ''' Contents keeps each distinct text in first-seen order while ContentCounts counts repeats.
    ''' LessonCount counts every lesson of the week, including lessons that had no curriculum text.
    ''' </summary>
    Private Class WeekSubjectData
        Public Property Contents As New List(Of String)
        Public Property ContentCounts As New Dictionary(Of String, Integer)
        Public Property LessonCount As Integer = 0
        Public Property BigoList As New List(Of String)
    End Class

    ''' <summary>
    ''' Runs the whole rebuild in order: open the template, unmerge and unlock, write week rows,
    ''' fill subject columns, add event notes, size rows, write the summary row, then protect. Later
    ''' steps find rows through jutoRowMap, so the week rows must be written first. Any exception is
    ''' reported in a message box, and the cursor is always restored.
    ''' </summary>
    Private Sub LoadAllSubjectData()
        UpdateInfo()
        Me.Cursor = Cursors.WaitCursor
        Try
            ' === [1. 템플릿 로드] ===
            Dim tmplJu As String
            ' thak 1 and 2 use one template, thak 3 and 4 a second, and thak 5 or more a third,
            ' matching the column layout in GetSubjectList.
            If thak < 3 Then : tmplJu = "전과목진도표2.ss7"
            ElseIf thak < 5 Then : tmplJu = "전과목진도표34.ss7"
            Else : tmplJu = "전과목진도표3.ss7" : End If
            Dim sAll As String = IO.Path.Combine(basePath, "프로그램자료", tmplJu)

            If Not IO.File.Exists(sAll) Then
                EduMsg.Show("템플릿 파일을 찾을 수 없습니다: " & tmplJu, "오류",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If

            ' Opening the template discards whatever the previous load wrote, so every reload
            ' starts from a clean sheet.
            fpAll.Open(sAll)
            Dim s = fpAll.ActiveSheet
            s.Protect = False

            ' === [1.5 span 해제] ===
            Dim processedSpans As New HashSet(Of String)
            ' Row 0 is skipped. Merged ranges in the data area are removed once each, keyed by
            ' their anchor cell, so that per-cell values and heights written later are not hidden
            ' by template merges. Only columns 0 to 35 are unlocked.
            For r = 1 To s.RowCount - 1
                For c = 0 To Math.Min(s.ColumnCount - 1, 35)
                    Try
                        Dim span = s.GetSpanCell(r, c)
                        If span IsNot Nothing Then
                            Dim key = span.Row & "," & span.Column
                            If Not processedSpans.Contains(key) Then
                                processedSpans.Add(key)
                                s.RemoveSpanCell(span.Row, span.Column)
                            End If
                        End If
                    Catch
                    End Try
                    s.Cells(r, c).Locked = False
                Next
            Next

            ' === [2. 연간시간표 데이터 읽기] ===
            Dim weekData = Modules.YearTime.YearGridDbReader.ReadWeeks(thak, tban, hakki, tyear, "")

            ' With no timetable weeks, the notice is shown and the method returns early; the
            ' Finally block still resets the cursor.
            If weekData.Count = 0 Then
                ShowNoDataNotice(s)
                footerLabel.Text = $"  EASYEDU 교육과정 {tyear}  |  {thak}학년 {tban}반  |  연간시간표 자료 없음"
                Me.Text = $"EASYEDU 교육과정 {tyear} - 전과목진도표 ({thak}학년 {tban}반 {hakki})"
                Return
            End If

            Dim weekInfos As New List(Of WeekInfo)
            For Each week In weekData
                ' Weeks without a period text are dropped here, so they get no row and no entry in
                ' jutoRowMap. Their lessons and events are then skipped later.
                Dim gigan = If(week.Period, "").Trim()
                If String.IsNullOrEmpty(gigan) Then Continue For

                ' 수업 시간 수 계산 (전 요일 전 교시 순회)
                Dim hours As Integer = 0
                ' Scans the timetable grid of 6 rows by 10 columns and counts filled cells not
                ' tagged holiday or vacation. For example, 26 filled cells with 2 tagged holiday
                ' gives 24.
                For r = 0 To 5
                    For c = 0 To 9
                        Dim cell = If(week.Cells(r, c), "").Trim()
                        If cell = "" Then Continue For
                        Dim tag = If(week.Tags(r, c), "")
                        If tag = "holiday" OrElse tag = "vacation" Then Continue For
                        hours += 1
                    Next
                Next

                ' Spaces are removed before the split. For example, "3.2 - 3.6" becomes "3.2-3.6",
                ' which parses to sMonth 3, sDay 2, eMonth 3 and eDay 6. When the end part has no
                ' month, eMonth takes the start month. Anything that is not exactly two
                ' dash-separated parts leaves all four at 0.
                Dim giganForClean = gigan.Replace(" ", "")
                Dim rangeParts = giganForClean.Split("-"c)
                Dim sMonth As Integer = 0, sDay As Integer = 0
                Dim eMonth As Integer = 0, eDay As Integer = 0
                If rangeParts.Length = 2 Then
                    Dim sParts = rangeParts(0).Split("."c)
                    Dim eParts = rangeParts(1).Split("."c)
                    If sParts.Length >= 2 Then
                        Integer.TryParse(sParts(0), sMonth)
                        Integer.TryParse(sParts(1), sDay)
                    End If
                    If eParts.Length >= 2 Then
                        Integer.TryParse(eParts(0), eMonth)
                        Integer.TryParse(eParts(1), eDay)
                    End If
                    If eMonth = 0 Then eMonth = sMonth
                End If

                ' StartNum and EndNum pack the date as month * 100 + day, so 3.2 gives 302. A week
                ' whose period did not parse gets an empty Month.
                weekInfos.Add(New WeekInfo With {
                    .WeekLabel = week.WeekNo.ToString(),
                    .Gigan = gigan,
                    .Days = If(week.Days >= 0, week.Days.ToString(), ""),
                    .Hours = If(hours > 0, hours.ToString(), ""),
                    .StartNum = sMonth * 100 + sDay,
                    .EndNum = eMonth * 100 + eDay,
                    .Month = If(sMonth > 0, sMonth.ToString(), "")
                })
            Next

            ' The map uses the week number text as key and a 1-based row as value. Rows start at 2
            ' and advance by 3, so weeks land on sheet row indexes 1, 4, 7 and so on. The index
            ' after each week row later holds the running lesson total.
            Dim jutoRowMap As New Dictionary(Of String, Integer)
            Dim GigResize As Integer = 3
            Dim currentRow As Integer = 2

            For Each info In weekInfos
                ' The sheet grows ahead of each write because SV silently ignores cells past
                ' RowCount.
                Dim row As Integer = currentRow - 1
                If row >= s.RowCount Then s.RowCount = row + 5
                SV(s, row, 0, info.Month)
                SV(s, row, 1, info.WeekLabel)
                SV(s, row, 2, info.Gigan)
                SV(s, row, 3, info.Days)
                SV(s, row, 4, info.Hours)

                jutoRowMap(info.WeekLabel) = currentRow
                currentRow += GigResize
            Next

            ' Reserves room below the last week block for its running-total row and the summary
            ' row.
            If currentRow + 2 > s.RowCount Then s.RowCount = currentRow + 2


            ' === [4. 특기사항 데이터 준비] ===
            Dim weekSpecialDict As New Dictionary(Of String, List(Of String))
            Dim SubjectList = GetSubjectList()

            ' Collects event-tagged cells per week with duplicates removed. All weeks are scanned
            ' here, but only weeks that got a row are written out later.
            For Each week In weekData
                Dim weekNo = week.WeekNo.ToString()
                For r = 0 To 5
                    For c = 0 To 9
                        Dim tag = If(week.Tags(r, c), "")
                        If tag <> "event" Then Continue For
                        Dim ev = If(week.Cells(r, c), "").Trim()
                        If ev = "" Then Continue For
                        Dim evDisp As String = ev
                        If week.DatesValid Then
                            Dim evD = week.Dates(r)
                            ' Indexes a seven-character day string by DayOfWeek, which starts at
                            ' Sunday = 0. An event dated March 5 on a Wednesday becomes "3.5(수) "
                            ' followed by the event text. Without valid dates, the raw text is
                            ' used.
                            Dim evDowKo As String = "일월화수목금토"(CInt(evD.DayOfWeek)).ToString()
                            evDisp = evD.Month & "." & evD.Day & "(" & evDowKo & ") " & ev
                        End If
                        If Not weekSpecialDict.ContainsKey(weekNo) Then weekSpecialDict(weekNo) = New List(Of String)
                        ' An event repeated in several periods of the same week is listed once.
                        If Not weekSpecialDict(weekNo).Contains(evDisp) Then weekSpecialDict(weekNo).Add(evDisp)
                    Next
                Next
            Next

            ' === [5. 과목별 데이터 기록] ===
            For Each subj In SubjectList
                ' A one-character membership test. Of the codes in the subject lists, only "학" and
                ' "종" fall in this set and use the ju/chang formatting below.
                Dim isMultiColumn As Boolean = "창자동봉진안환독인학종".Contains(subj.Code)
                ' 창체(종) 과목: 창체 코드("창")도 함께 읽음
                Dim subjectCodes As New HashSet(Of String) From {subj.Code}
                ' Lessons recorded under "창" in the timetable are merged into the "종" column.
                If subj.Code = "종" Then subjectCodes.Add("창")
                ' Returns this subject's lessons across all weeks in order; their position ei is
                ' what pairs each one with a curriculum row.
                Dim entries = Modules.YearTime.YearGridDbReader.FlattenEntries(weekData, subjectCodes, True)
                Dim curriRows As List(Of String()) = LoadCurriculumRows(subj.Code)
                Dim colMap = If(Modules.CurriculumSeedBuilder.IsChangcheCode(subj.Code),
                                    Modules.CurriculumSeedBuilder.CurriChangcheColMap,
                                    Modules.CurriculumSeedBuilder.CurriSubjectColMap)

                Dim weekSubjDict As New Dictionary(Of String, WeekSubjectData)
                For ei = 0 To entries.Count - 1
                    Dim entry = entries(ei)
                    Dim timeKey As String = entry.WeekNo.ToString()
                    ' The ei-th lesson uses the ei-th curriculum row. When there are more lessons
                    ' than rows, the extra lessons still count toward LessonCount but add no text.
                    Dim currentCells = If(ei < curriRows.Count, curriRows(ei), Nothing)
                    Dim thisEntryText As String = ""

                    If currentCells IsNot Nothing Then
                        If isMultiColumn Then
                            Dim juVal As String = MC(currentCells, colMap, "ju")
                            If juVal = "" Then juVal = MC(currentCells, colMap, "de")
                            Dim changRaw As String = MC(currentCells, colMap, "chang")
                            Dim changPrefix As String = ""
                            ' The activity kind is taken from the chang cell by keyword, with any
                            ' other non-empty value kept as it is after a star.
                            If changRaw.Contains("자율") Then : changPrefix = "★자율자치활동"
                            ElseIf changRaw.Contains("동아리") Then : changPrefix = "★동아리활동"
                            ElseIf changRaw.Contains("봉사") Then : changPrefix = "★봉사활동"
                            ElseIf changRaw.Contains("진로") Then : changPrefix = "★진로활동"
                            ElseIf changRaw <> "" Then : changPrefix = "★" & changRaw : End If
                            ' Leading markers and spaces are stripped before the prefix is joined
                            ' on. For example, chang "동아리 활동" with ju "◆ 자기소개" gives "★동아리활동자기소개".
                            Dim juClean = juVal.TrimStart("◆"c, "★"c, "●"c, "-"c, " "c)
                            thisEntryText = changPrefix & juClean
                        Else
                            Dim singleVal As String = MC(currentCells, colMap, "so")
                            If singleVal = "" Then singleVal = MC(currentCells, colMap, "de")
                            thisEntryText = singleVal
                            ' 통합(통) 과목: so 옆의 jok 셀 내용을 <> 에 덧붙임
                            If subj.Code = "통" Then
                                Dim jokVal As String = MC(currentCells, colMap, "jok")
                                If jokVal <> "" Then
                                    thisEntryText = singleVal & "<" & jokVal & ">"
                                End If
                            End If
                        End If
                    End If

                    If Not weekSubjDict.ContainsKey(timeKey) Then
                        weekSubjDict(timeKey) = New WeekSubjectData()
                    End If
                    Dim wd = weekSubjDict(timeKey)
                    ' Counted before the text check, so a week's lesson count includes lessons
                    ' whose curriculum text is missing or empty.
                    wd.LessonCount += 1
                    If Not String.IsNullOrEmpty(thisEntryText.Trim()) Then
                        ' Identical trimmed texts within one week are merged; Contents gets the
                        ' text only on first sight, which keeps the display order.
                        If wd.ContentCounts.ContainsKey(thisEntryText.Trim()) Then
                            wd.ContentCounts(thisEntryText.Trim()) += 1
                        Else
                            wd.ContentCounts(thisEntryText.Trim()) = 1
                            wd.Contents.Add(thisEntryText.Trim())
                        End If
                    End If
                Next

                For Each kvp In weekSubjDict
                    Dim wTime = kvp.Key
                    Dim wd = kvp.Value
                    ' Weeks dropped for lacking a period have no row, so their lessons are not
                    ' written.
                    If Not jutoRowMap.ContainsKey(wTime) Then Continue For

                    Dim writeRow As Integer = jutoRowMap(wTime) - 1

                    ' 과목 내용 기록 (각 내용 옆에 (회수) 표시)
                    Dim sb As New StringBuilder()
                    For Each item In wd.Contents
                        Dim cnt As Integer = 1
                        If wd.ContentCounts.ContainsKey(item) Then
                            cnt = wd.ContentCounts(item)
                        End If
                        ' Items are joined by line breaks with their repeat counts. For example,
                        ' texts A, A, B give "A(2)", a new line, then "B(1)". The row-height step
                        ' later counts these lines.
                        If sb.Length > 0 Then sb.Append(Environment.NewLine)
                        sb.Append(item & "(" & cnt & ")")
                    Next
                    Dim totalContent As String = sb.ToString()
                    SV(s, writeRow, subj.ACOL - 1, totalContent)
                    ' 차시수 기록
                    SV(s, writeRow, subj.SCOL - 1, wd.LessonCount.ToString())
                Next

                ' 차시수 행: 차시가 있는 주 아래 행에 누적합 표시
                Dim cumChaSi As Integer = 0
                ' Walks weeks in timetable order and adds each week's count from the SCOL cell.
                ' The total so far is written in the row just below any week that has lessons. For
                ' example, counts 3, 0, 4 write 3 under the first week, nothing under the second
                ' and 7 under the third.
                For Each week In weekInfos
                    If Not jutoRowMap.ContainsKey(week.WeekLabel) Then Continue For
                    Dim dataRow = jutoRowMap(week.WeekLabel) - 1
                    Dim existing = GC(s, dataRow, subj.SCOL - 1)
                    Dim intVal As Integer = 0
                    Integer.TryParse(existing, intVal)
                    If intVal <> 0 Then
                        cumChaSi += intVal
                        If dataRow + 1 < s.RowCount Then
                            SV(s, dataRow + 1, subj.SCOL - 1, cumChaSi.ToString())
                        End If
                    End If
                Next

                ' 차시 합계가 0인 과목은 열 숨기기 (내용 열, 차시 열 모두)
                If cumChaSi = 0 Then
                    ' Both columns of a subject with no lessons in the semester are hidden; the
                    ' bound checks guard templates with fewer columns.
                    If subj.SCOL - 1 < s.ColumnCount Then s.Columns(subj.SCOL - 1).Visible = False
                    If subj.ACOL - 1 < s.ColumnCount Then s.Columns(subj.ACOL - 1).Visible = False
                End If
            Next

            ' === [5. 특기사항 행 데이터 입력] ===
            Dim stInfo As Integer = s.ColumnCount - 2
            ' The inner Exit For leaves only the header-row loop and the column loop keeps going
            ' downward. stInfo therefore ends at the lowest column index of 10 or more whose
            ' header contains "비". When no header matches, it stays at the second-to-last column.
            For c As Integer = s.ColumnCount - 1 To 10 Step -1
                Try
                    For hr As Integer = 0 To s.ColumnHeader.RowCount - 1
                        Dim v = s.ColumnHeader.Cells(hr, c).Value
                        If v IsNot Nothing AndAlso v.ToString().Contains("비") Then
                            stInfo = c
                            Exit For
                        End If
                    Next
                Catch
                End Try
            Next

            ' Event notes for a week are written into the first row of that week's block, one per
            ' line.
            For Each week In weekInfos
                If Not jutoRowMap.ContainsKey(week.WeekLabel) Then Continue For
                If Not weekSpecialDict.ContainsKey(week.WeekLabel) Then Continue For
                Dim dataRow As Integer = jutoRowMap(week.WeekLabel) - 1
                Dim stContent As String = String.Join(Environment.NewLine, weekSpecialDict(week.WeekLabel))
                SV(s, dataRow, stInfo, stContent)
            Next

            ' === [5-1. 행 높이 자동 조절 (과목 내용 라인 수 기준, 기간/일수/시간 제외)] ===
            For Each week In weekInfos
                If Not jutoRowMap.ContainsKey(week.WeekLabel) Then Continue For
                Dim dataRow As Integer = jutoRowMap(week.WeekLabel) - 1
                Dim maxLines As Integer = 1
                ' 과목 내용 열만 측정 (기간/일수/시간 제외)
                For Each subj In SubjectList
                    Dim txt As String = GC(s, dataRow, subj.ACOL - 1)
                    If txt <> "" Then
                        ' Counts lines by splitting on NewLine, matching how contents were joined.
                        ' For example, 3 lines give max(30, 3 * 20 + 6) = 66, and a single line
                        ' gives 30.
                        Dim lines As Integer = txt.Split(New String() {Environment.NewLine}, StringSplitOptions.None).Length
                        If lines > maxLines Then maxLines = lines
                    End If
                Next
                ' 최소 30, 줄당 20 + 여유 6
                s.Rows(dataRow).Height = Math.Max(30, maxLines * 20 + 6)
            Next

            ' === [셀 정렬 적용] ===
            For r As Integer = 1 To s.RowCount - 1
                ' Centers every cell from row 1 over the first 36 columns, including template
                ' cells that SV never touched.
                For c As Integer = 0 To Math.Min(s.ColumnCount - 1, 35)
                    s.Cells(r, c).VerticalAlignment = CellVerticalAlignment.Center
                    s.Cells(r, c).HorizontalAlignment = CellHorizontalAlignment.Center
                Next
            Next

            ' === [7. 갈무리 행 (차시수 합계)] ===
            Dim gr As Integer = currentRow
            ' currentRow has already moved past the last week block. For example, with three
            ' weeks, currentRow ends at 11 and the summary goes at row index 10, two rows below
            ' the last running-total row at index 8.
            Dim jumuRow As Integer = gr - 1

            ' Adds rows if the summary row would fall outside the sheet.
            If jumuRow + 1 > s.RowCount Then s.RowCount = jumuRow + 2

            ' 일수/시간 합계 계산
            Dim totalDays As Integer = 0
            Dim totalHours As Integer = 0
            ' Week values that are empty or not numeric add 0 through TryParse, so a week with no
            ' hours does not break the total.
            For Each week In weekInfos
                Dim dCount As Integer = 0
                Integer.TryParse(week.Days, dCount)
                totalDays += dCount
                Dim hCount As Integer = 0
                Integer.TryParse(week.Hours, hCount)
                totalHours += hCount
            Next

            ' 갈무리 행: 일수(col3), 시간(col4) 합계만 표시
            SV(s, jumuRow, 3, totalDays.ToString())
            SV(s, jumuRow, 4, totalHours.ToString())

            ' === [갈무리 행: 과목별 차시 합계] ===
            For Each subj In SubjectList
                ' 마지막 주부터 역순으로 누적 차시 값이 있는 행 찾기
                For i = weekInfos.Count - 1 To 0 Step -1
                    ' The last non-empty running-total cell, searched from the final week back, is
                    ' the semester total for the subject. If no week has lessons, the summary cell
                    ' is left as the template had it.
                    If Not jutoRowMap.ContainsKey(weekInfos(i).WeekLabel) Then Continue For
                    Dim dataRow = jutoRowMap(weekInfos(i).WeekLabel) - 1
                    Dim val = GC(s, dataRow + 1, subj.SCOL - 1)
                    If val <> "" Then
                        SV(s, jumuRow, subj.SCOL - 1, val)
                        Exit For
                    End If
                Next
            Next

            ' 갈무리 행 서식
            For c = 0 To Math.Min(s.ColumnCount - 1, 35)
                ' Only the first 36 columns are styled, the same range used by the unlock and
                ' alignment loops.
                s.Cells(jumuRow, c).BackColor = Color.FromArgb(235, 235, 240)
                s.Cells(jumuRow, c).Font = New Font("맑은 고딕", 9, FontStyle.Bold)
            Next
            s.Rows(jumuRow).Height = 28
            ' Cuts off any template rows after the summary row.
            s.RowCount = jumuRow + 1

            ' === [8. 보호] ===
            s.Protect = True
            ' Protection is turned back on only after all writes; a transparent lock color keeps
            ' locked cells from being tinted.
            s.LockBackColor = Color.Transparent
            fpAll.HorizontalScrollBarPolicy = ScrollBarPolicy.AsNeeded

            ' === [footer 레이블] ===
            Me.Text = $"EASYEDU 교육과정 {tyear} - 전과목진도표 ({thak}학년 {tban}반 {hakki})"
            footerLabel.Text = $"  EASYEDU 교육과정 {tyear}  |  {thak}학년 {tban}반  |  전과목진도표 ({hakki})"

        Catch ex As Exception
            ' Any failure during the build leaves the sheet as far as it got and shows the message
            ' with its stack trace.
            EduMsg.Show("전과목진도표 로딩 오류: " & ex.Message & Environment.NewLine & ex.StackTrace, "오류",
                        MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on the early returns as well, so the wait cursor never stays on.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Writes outside the sheet, or at negative indexes, are ignored without error, and exceptions
    ''' while writing are swallowed. Each written cell gets its own multiline, word-wrapping text
    ''' type so that line-joined contents show on separate lines.
    ''' </summary>
    Private Sub SV(s As SheetView, r As Integer, c As Integer, v As String)
        If r < 0 OrElse c < 0 Then Return
        If r >= s.RowCount OrElse c >= s.ColumnCount Then Return

        Try
            ' A new cell type per call means changing these options affects only cells written
            ' through SV.
            Dim tct As New TextCellType()
            tct.Multiline = True
            tct.WordWrap = True
            With s.Cells(r, c)
                .CellType = tct
                .Value = v
                .ForeColor = Color.Black
                .HorizontalAlignment = CellHorizontalAlignment.Center
                .VerticalAlignment = CellVerticalAlignment.Center
            End With
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Returns the trimmed text of a cell, or an empty string for a cell out of range, a null value
    ''' or any error. Callers can therefore compare with "" without null checks.
    ''' </summary>
    Private Function GC(s As SheetView, r As Integer, c As Integer) As String
        If r < 0 OrElse c < 0 Then Return ""
        Try
            If r >= s.RowCount OrElse c >= s.ColumnCount Then Return ""
            Dim cellValue = s.Cells(r, c).Value
            If cellValue Is Nothing Then Return ""
            Return cellValue.ToString().Trim()
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>교육과정(curriCode, grade, hakki)의 행 목록을 반환합니다.
    ''' JSON텍스트에서 {"cells":[...]} 배열을 추출해 각 행의 셀 배열을 반환합니다.</summary>
    Private Function LoadCurriculumRows(curriCode As String) As List(Of String())
        ' Rows come back compacted: the title object and rows without ju, de or so are removed, so
        ' list position lines up with the order of lessons in LoadAllSubjectData. Any failure or
        ' missing data gives an empty list rather than an exception.
        Dim rows As New List(Of String())

        ' 창체/기관청소(창) 과목은 changche 열맵, 일반 과목은 subject 열맵
        Dim colMap As Dictionary(Of String, Integer) =
            If(Modules.CurriculumSeedBuilder.IsChangcheCode(curriCode), Modules.CurriculumSeedBuilder.CurriChangcheColMap,
                            Modules.CurriculumSeedBuilder.CurriSubjectColMap)

        Dim cur As String = ""
        Try
            cur = Data.EasyEduDb.Get교육과정2(thak, hakki, curriCode, tyear)
        Catch
        End Try

        ' A failed query leaves cur empty, and text shorter than 10 characters is treated as
        ' having no rows.
        If String.IsNullOrEmpty(cur) OrElse cur.Length < 10 Then Return rows

        ' "rows":[ 블록 위치 찾기
        Dim rowsKey As String = """rows"":["
        ' Finds the first occurrence of the rows key in plain text, without a JSON parser; the
        ' scan starts just after its opening bracket.
        Dim rowsIdx As Integer = cur.IndexOf(rowsKey)
        If rowsIdx < 0 Then Return rows

        Dim p As Integer = rowsIdx + rowsKey.Length
        Dim rowIdx As Integer = 0   ' 0번째 행 = 블록 타이틀 (건너뜀)
        While p < cur.Length
            ' Skips separators between row objects; only spaces, commas, CR, LF and tabs are
            ' allowed here.
            While p < cur.Length AndAlso (cur(p) = " "c OrElse cur(p) = ","c OrElse cur(p) = ControlChars.Cr OrElse cur(p) = ControlChars.Lf OrElse cur(p) = ControlChars.Tab)
                p += 1
            End While
            If p >= cur.Length OrElse cur(p) = "]"c Then Exit While
            ' Anything other than a row object ends the scan, and the rows gathered so far are
            ' kept.
            If cur(p) <> "{"c Then Exit While

            ' FindMatchingBrace gives the index of the closing brace for the object starting at p;
            ' a negative result stops the scan.
            Dim e As Integer = Modules.CurriculumGridJson.FindMatchingBrace(cur, p)
            If e < 0 Then Exit While
            Dim rowJson As String = cur.Substring(p, e - p + 1)
            p = e + 1

            Dim cellArr() As String = Modules.CurriculumGridJson.ExtractJsonArray(rowJson, "cells")
            Dim thisRowIdx As Integer = rowIdx
            rowIdx += 1

            ' 0번째 행 = 블록 타이틀 → 건너뜀, 1번째 행부터 차시 행
            If thisRowIdx = 0 Then Continue While
            ' rowIdx has already moved on, so a row object without cells still takes its place in
            ' the count but adds nothing.
            If cellArr Is Nothing OrElse cellArr.Length = 0 Then Continue While

            ' 실제 시수/단원/소단원 중 하나가 있는 행만 추가
            Dim hasData As Boolean = False
            ' A row counts as a lesson row if any of the ju, de or so cells has text, going by the
            ' given column map.
            For Each checkKey In {"ju", "de", "so"}
                If MC(cellArr, colMap, checkKey) <> "" Then
                    hasData = True
                    Exit For
                End If
            Next
            If Not hasData Then Continue While

            rows.Add(cellArr)
        End While

        Return rows
    End Function

    ''' <summary>셀 배열에서 열맵 key에 해당하는 값을 반환합니다.</summary>
    Private Function MC(cells As String(), colMap As Dictionary(Of String, Integer), key As String) As String
        ' Returns "" for a null array, a key missing from the map, a negative column or a column
        ' past the array's end. Otherwise it returns the cell text trimmed, with null treated as
        ' "".
        If cells Is Nothing Then Return ""
        Dim col As Integer = -1
        If Not colMap.TryGetValue(key, col) OrElse col < 0 Then Return ""
        If col >= cells.Length Then Return ""
        Return If(cells(col), "").Trim()
    End Function

    ''' <summary>
    ''' Writes a centered message across row 4 from column 2. The sheet is first grown to at least 6
    ''' rows, and a failed merge is ignored so the message is still written.
    ''' </summary>
    Private Sub ShowNoDataNotice(s As SheetView)
        Try
            If s.RowCount < 6 Then s.RowCount = 6
            Try
                ' Spans at most 20 columns and never past the sheet's second-to-last column.
                s.AddSpanCell(4, 2, 1, Math.Min(20, s.ColumnCount - 2))
            Catch
            End Try
            s.Rows(4).Height = 70
            With s.Cells(4, 2)
                .Value = "연간시간표 자료가 없습니다.  연간시간표를 먼저 작성하세요."
                .Font = New Font("맑은 고딕", 10, FontStyle.Bold)
                .ForeColor = Color.FromArgb(120, 120, 120)
                .HorizontalAlignment = CellHorizontalAlignment.Center
                .VerticalAlignment = CellVerticalAlignment.Center
            End With
        Catch
        End Try
    End Sub

End Class
End Namespace
