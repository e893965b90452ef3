' Fills a Hangul (HWP) template with a school year's calendar data taken from three FarPoint
' spreadsheets, then saves the result under a timestamped name and shows it in a viewer form.
' Export drives the whole run: it picks a template and a field prefix from the form code, starts
' the HWP COM object, fills the calendar rows for each term, then the summary, holiday and monthly
' study-day fields, optionally merges month cells, resizes the table and saves. Every helper works
' on the shared hwp field, so InitHwp and the template Open must succeed before any fill call.
' Calendar field names are a prefix, a term digit "1" or "2", and a two-digit row number, so the
' template's field names must follow the same pattern.
Imports DevExpress.WindowsMailClient.Win.Forms
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.XtraSplashScreen
Imports FarPoint.Win.Spread
Imports HwpObjectLib

Namespace Modules.Haksa

    ''' <summary>
    ''' 학사일정 한글(HWP) 변환 출력 모듈
    ''' 스프레드시트 데이터를 템플릿에 채워 넣고 한글 문서로 저장 후 뷰어를 엽니다.
    ''' </summary>
    Public Class HaksaHwpExporter

        Private ReadOnly basePath As String
        ''' <summary>
        ''' Grade number, used only in the 학반이름 and 학교명 texts.
        ''' </summary>
        Private ReadOnly thak As Integer
        ''' <summary>
        ''' Academic year as text; several methods run it through CInt, so anything non-numeric
        ''' raises an exception inside Export.
        ''' </summary>
        Private ReadOnly tyear As String
        Private ReadOnly schoolName As String
        ''' <summary>
        ''' Main schedule sheet. Rows 0–9 are read by fixed position: column 2 holds a date and
        ''' column 1 its weekday.
        ''' </summary>
        Private ReadOnly fpHaksa As FpSpread
        ''' <summary>
        ''' First-term calendar grid (column 0 month label, column 2 period, columns 3–7 day cells,
        ''' column 8 class days); fpCalendar2 has the same layout for the second term.
        ''' </summary>
        Private ReadOnly fpCalendar As FpSpread
        Private ReadOnly fpCalendar2 As FpSpread
        Private ReadOnly holidayDates As List(Of Date)
        ''' <summary>
        ''' Filled only by SetHolidayNames. Lookups use dates built with no time part, so keys that
        ''' carry a time never match.
        ''' </summary>
        Private ReadOnly holidayNames As New Dictionary(Of Date, String)
        ''' <summary>
        ''' Term totals come from the caller and are written as they are; they are never summed from
        ''' the grid rows.
        ''' </summary>
        Private ReadOnly days1Hakki As Integer
        Private ReadOnly days2Hakki As Integer
        ''' <summary>
        ''' Set by InitHwp. It is set back to Nothing after a failed open, after an error, or once
        ''' the viewer has been handed the object.
        ''' </summary>
        Private hwp As IHwpObject
        ' Study days by month. Both terms' calendars add into it, so a month split between the terms counts both.
        Private ReadOnly monthDays As New Dictionary(Of Integer, Integer)

        ''' <summary>
        ''' Holds references to the caller's grids and list. holidayNames is not set here, so
        ''' SetHolidayNames must run before Export or every holiday-name lookup comes back empty.
        ''' </summary>
        Public Sub New(basePath As String, thak As Integer, tyear As String, schoolName As String,
                       fpHaksa As FpSpread, fpCalendar As FpSpread, fpCalendar2 As FpSpread,
                       holidayDates As List(Of Date), days1Hakki As Integer, days2Hakki As Integer)
            Me.basePath = basePath
            Me.thak = thak
            Me.tyear = tyear
            Me.schoolName = schoolName
            Me.fpHaksa = fpHaksa
            Me.fpCalendar = fpCalendar
            Me.fpCalendar2 = fpCalendar2
            Me.holidayDates = holidayDates
            Me.days1Hakki = days1Hakki
            Me.days2Hakki = days2Hakki
        End Sub

        ''' <summary>공휴일 이름 매핑을 설정합니다. (DB에서 계산 후 전달)</summary>
        Public Sub SetHolidayNames(names As Dictionary(Of Date, String))
            ' Clearing first makes repeated calls replace the mapping. Copying the entries means
            ' later changes to the caller's dictionary have no effect here.
            holidayNames.Clear()
            For Each kvp In names
                holidayNames(kvp.Key) = kvp.Value
            Next
        End Sub

        ''' <summary>
        ''' 한글 변환 실행 — 메인 진입점
        ''' </summary>
        Public Sub Export(yangsik As String)
            ' When the setting forbids HWP output, the method returns without any message.
            If Not AppSettings.한글출력허용() Then Exit Sub

            Dim hwpTemplateFile As String = SelectTemplate(yangsik)
            If String.IsNullOrEmpty(hwpTemplateFile) OrElse Not IO.File.Exists(hwpTemplateFile) Then
                ' The message shows the full path that was tried, which makes a missing file in
                ' the 프로그램자료 folder easy to spot.
                EduMsg.Show("HWP 템플릿 파일을 찾을 수 없습니다." & Chr(13) & Chr(10) & hwpTemplateFile, "학사일정 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            Dim docTitle As String = GetDocTitle(yangsik)

            Try
                ' The wait form opens before InitHwp, and InitHwp closes it itself if the COM
                ' object can't be created.
                SplashScreenManager.ShowDefaultWaitForm("한글 변환 중...", docTitle & "을(를) 변환하고 있습니다.")
                If Not InitHwp() Then Exit Sub
                Dim opened As Boolean = hwp.Open(hwpTemplateFile, "", "versionwarning:false")
                ' A failed open returns without raising an exception, so the outer Catch never
                ' runs. The wait form and the HWP instance therefore have to be cleaned up here.
                If Not opened Then
                    Try : SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try
                    Try : hwp.Quit() : Catch : End Try
                    hwp = Nothing
                    EduMsg.Show("HWP 템플릿 열기 실패: " + hwpTemplateFile, "학사일정 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
                Try
                    ' Hides the HWP editing window while fields are filled. Failure is ignored,
                    ' because filling works either way.
                    hwp.XHwpWindows.Item(0).Visible = False
                Catch
                End Try

                ' 학기 구분 프리픽스 ("학" = 1_1/1_2 등, "날" = 2, "기" = 3)
                Dim prefix As String = GetPeriodPrefix(yangsik)

                ' 양식 1_2 특수: 학반이름 설정
                SplashScreenManager.Default.SetWaitFormDescription("1학기 데이터를 채우고 있습니다.")
                ' FillCalendar must come before MergeMonthCells, which reads the 주 field texts
                ' written here. FillCalendar also deletes unused rows before any merge happens.
                FillCalendar(fpCalendar, "1", prefix)
                ' For form 1_2, this writes the name with the grade. FillSummaryFields then skips
                ' 학반이름 for 1_2, so this value is the one that stays.
                If yangsik = "1_2" Then FillHwp1Style(fpCalendar, "1", prefix)

                SplashScreenManager.Default.SetWaitFormDescription("2학기 데이터를 채우고 있습니다.")
                FillCalendar(fpCalendar2, "2", prefix)
                If yangsik = "1_2" Then FillHwp1Style(fpCalendar2, "2", prefix)

                SplashScreenManager.Default.SetWaitFormDescription("요약 정보를 채우고 있습니다.")
                ' 공통 기본 필드
                FillSummaryFields(yangsik)
                ' Cleared once per export, so a second Export on the same instance does not carry
                ' totals over, while the two calls below add into the same dictionary.
                monthDays.Clear()
                FillMonthlyStudyDays(fpCalendar, tyear)
                FillMonthlyStudyDays(fpCalendar2, tyear)

                ' 1_x 양식: 연속 동월 셀 세로 병합
                If yangsik.StartsWith("1") Then
                    ' Only the 1_x forms merge month cells. Other forms keep one month label per
                    ' row.
                    MergeMonthCells(fpCalendar, "1", prefix)
                    MergeMonthCells(fpCalendar2, "2", prefix)
                End If

                ' 한글 표 크기 조절 (한 페이지 맞춤)
                AdjustTableSize(prefix)

                ' Output goes to 한글출력자료 under basePath, which is created if it is missing.
                Dim outputDir As String = IO.Path.Combine(basePath, "한글출력자료")
                If Not IO.Directory.Exists(outputDir) Then IO.Directory.CreateDirectory(outputDir)
                ' The timestamp goes down to the second, so a second export of the same form
                ' overwrites the first only if both finish within the same second.
                Dim timestamp As String = DateTime.Now.ToString("yyyy-MM-dd-HHmmss")
                Dim outputPath As String = IO.Path.Combine(outputDir, docTitle & "(" & timestamp & ").hwp")
                hwp.SaveAs(outputPath, "HWP", "")

                ' HWP 뷰어로 열기
                SplashScreenManager.CloseDefaultWaitForm()
                ' The viewer gets the same COM instance that holds the saved document. This class
                ' then drops its reference and never calls Quit on it.
                Dim viewer As New HwpViewerForm()
                viewer.InitHwp(hwp)
                viewer.OpenFile(outputPath)
                viewer.Show()
                hwp = Nothing

            Catch ex As Exception
                ' Any exception from filling, saving or opening the viewer ends up here: the wait
                ' form is closed and HWP is quit if this class still holds it.
                Try : SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try
                If hwp IsNot Nothing Then
                    Try : hwp.Quit() : Catch : End Try
                    hwp = Nothing
                End If
                EduMsg.Show("한글 변환 오류: " + ex.Message, "학사일정 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

#Region "양식 선택"

        ''' <summary>양식 코드에 따라 템플릿 파일 경로를 반환합니다.</summary>
        Private Function SelectTemplate(yangsik As String) As String
            ' Unknown codes fall back to the 학사일정3 template. They still get the "학" prefix and the
            ' plain title from the other helpers.
            Dim fileName As String
            Select Case yangsik
                Case "1_1" : fileName = "학사일정1_1.ssh"
                Case "1_2" : fileName = "학사일정1_2.ssh"
                ' Form 2 is the only one whose template depends on spreadsheet data.
                Case "2" : Return SelectTemplate2()
                Case "3" : fileName = "학사일정3.ssh"
                Case "4" : fileName = "학사일정4-4.ssh"
                Case "6" : fileName = "학사일정6.ssh"
                Case Else : fileName = "학사일정3.ssh"
            End Select
            Return IO.Path.Combine(basePath, "프로그램자료", fileName)
        End Function

        ''' <summary>양식 2 전용 — 1학기 종료월/2학기 시작월 기준 분기</summary>
        Private Function SelectTemplate2() As String
            ' Reads fixed rows of the main sheet: row 4 column 2 as the first-term end date and
            ' row 3 column 2 as the second-term start date.
            Dim sh As SheetView = fpHaksa.ActiveSheet
            Dim endDateStr As String = GetCellText(sh, 4, 2) ' 1학기 종료일
            Dim startDateStr As String = GetCellText(sh, 3, 2) ' 2학기 시작일

            Dim month1 As Integer = 0, month2 As Integer = 0
            ' The month is read from characters 6–7 of a zero-padded "yyyy.MM" or "yyyy-MM"
            ' prefix. If that fails, as with "2025.8.29", the whole date is parsed; a month that
            ' stays 0 picks the plain 학사일정2 template.
            If endDateStr.Length >= 7 Then Integer.TryParse(endDateStr.Substring(5, 2), month1)
            If startDateStr.Length >= 7 Then Integer.TryParse(startDateStr.Substring(5, 2), month2)
            Dim parsedDate As Date
            If month1 = 0 AndAlso TryParseDate(endDateStr, parsedDate) Then month1 = parsedDate.Month
            If month2 = 0 AndAlso TryParseDate(startDateStr, parsedDate) Then month2 = parsedDate.Month

            Dim fileName As String
            ' Examples: end 2025.08.29 with start 2025.08.30 gives 2-2; an end in September gives
            ' 2-3; an end from October to December gives 2-1. An end in July, or an August end
            ' followed by a September start, gives the plain template.
            If month1 = 8 AndAlso month2 = 8 Then
                fileName = "학사일정2-2.ssh"
            ElseIf month1 = 9 Then
                fileName = "학사일정2-3.ssh"
            ElseIf month1 > 8 Then
                fileName = "학사일정2-1.ssh"
            Else
                fileName = "학사일정2.ssh"
            End If

            Return IO.Path.Combine(basePath, "프로그램자료", fileName)
        End Function

#End Region

#Region "양식/프리픽스/타이틀 헬퍼"

        ''' <summary>
        ''' 양식 코드에 따른 HWP 필드 프리픽스 반환
        ''' - "날": 2 양식
        ''' - "기": 3 양식
        ''' - "학": 그 밖의 양식 (1_1, 1_2 등)
        ''' </summary>
        Private Function GetPeriodPrefix(yangsik As String) As String
            ' The prefix starts the name of each period field, for example "날105" or "학212".
            ' DeleteEmptyCalRows and AdjustTableSize build names the same way, so all three must
            ' agree with the template.
            Select Case yangsik
                Case "2" : Return "날"
                Case "3" : Return "기"
                Case Else : Return "학"
            End Select
        End Function

        ''' <summary>양식별 문서 타이틀을 반환합니다.</summary>
        Private Function GetDocTitle(yangsik As String) As String
            ' The title is used both in the wait-form text and as the output file name.
            Select Case yangsik
                Case "1_1" : Return tyear + "학년도 연간 학사일정 및 학교행사"
                Case "1_2" : Return tyear + "학년도 학사일정 및 주요행사"
                Case "2" : Return tyear + "학년도 주요 학사일정"
                Case "3" : Return tyear + "학년도 학사일정"
                Case "4" : Return tyear + "학년도 학사일정 수업일수"
                Case "6" : Return tyear + "학년도 학사일정 달력형"
                Case Else : Return tyear + "학년도 학사일정"
            End Select
        End Function

#End Region

        ''' <summary>한글 COM 객체 초기화</summary>
        Private Function InitHwp() As Boolean
            Try
                ' Creates HWP through its registered ProgID. This fails when Hangul is not
                ' installed or not registered.
                hwp = CType(CreateObject("HWPFrame.HwpObject", ""), IHwpObject)
            Catch ex As Exception
                ' Export returns without reaching its Catch when this returns False, so the wait
                ' form is closed here.
                Try : SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try
                EduMsg.Show("한글(HWP) 프로그램을 찾을 수 없습니다." + Chr(13) + Chr(10) + ex.Message, "학사일정 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
            Try
                ' Module registration is attempted, and a failure is ignored so the export still
                ' goes ahead.
                hwp.RegisterModule("FilePathCheckDLL", "FilePathCheckerModuleExample")
            Catch
            End Try
            Try
                ' The message-box mode call is wrapped the same way, so an error here never stops
                ' the export.
                hwp.SetMessageBoxMode(16)
            Catch
            End Try
            Return True
        End Function

        ''' <summary>
        ''' 달력 스프레드를 순회하며 HWP 필드에 데이터를 채웁니다.
        ''' 필드명 예시: 주101, 수101, 휴101, 휴비101, 행101, 교101, 교1합
        ''' </summary>
        Private Sub FillCalendar(fp As FpSpread, hakki As String, periodPrefix As String)
            If fp.Sheets.Count = 0 Then Exit Sub
            Dim sheet As SheetView = fp.ActiveSheet
            If sheet.RowCount = 0 Then Exit Sub

            ' Counts only rows that have a period, so field numbers stay continuous. For example,
            ' if sheet rows 0–4 have row 2 blank, they fill fields 01–04. "D2" pads 1–9 to two
            ' digits.
            Dim fieldIndex As Integer = 0
            For r As Integer = 0 To sheet.RowCount - 1
                Dim monthLabel As String = GetCellText(sheet, r, 0) ' A열: 월 구분
                ' Subtotal and total rows are skipped and the scan goes on, unlike
                ' MergeMonthCells, which stops at the first one.
                If monthLabel.Contains("소계") OrElse monthLabel.Contains("합계") Then Continue For

                Dim period As String = GetCellText(sheet, r, 2) ' C열: 기간
                If String.IsNullOrEmpty(period.Trim()) Then Continue For

                fieldIndex += 1
                Dim fnum As String = fieldIndex.ToString("D2")

                ' 주 필드(월 구분), 프리픽스 필드(기간)
                SafePutField("주" + hakki + fnum, monthLabel)
                SafePutField(periodPrefix + hakki + fnum, period)

                ' I열: 수업일수
                Dim classDays As String = GetCellText(sheet, r, 8)
                SafePutField("수" + hakki + fnum, classDays)

                ' D~H열: 색상이 있는 셀(휴업) 카운트 + 공휴일 이름
                Dim holidayCount As Integer = 0
                Dim holidayNameStr As String = ""
                For c As Integer = 3 To 7
                    Dim bg As System.Drawing.Color = sheet.Cells(r, c).BackColor
                    ' A strongly red background marks a closed day. For example, 255,200,200
                    ' counts and white 255,255,255 does not. A coloured cell with no text still
                    ' adds to the count.
                    If bg.R > 240 AndAlso bg.G < 230 AndAlso bg.B < 230 Then
                        holidayCount += 1
                        Dim cellText As String = GetCellText(sheet, r, c)
                        If cellText <> "" Then
                            Dim mon1 As Integer = 0
                            Integer.TryParse(GetMonthFromPeriod(period), mon1)
                            Dim dayNum As Integer = 0
                            Integer.TryParse(cellText, dayNum)
                            If mon1 > 0 AndAlso dayNum > 0 Then
                                Dim startPart As String = period.Split("~"c)(0)
                                Dim startDay As Integer = 0
                                ' The start day is the text after the first dot of the period's
                                ' start. For "2.28~3.4", the start day is 28, so cell "2" (below
                                ' 28) moves to month 3.
                                Integer.TryParse(startPart.Substring(startPart.IndexOf(".") + 1).Trim(), startDay)
                                ' December rolls over to January for days that fall past the end
                                ' of the month.
                                If dayNum < startDay Then mon1 = If(mon1 = 12, 1, mon1 + 1)
                                Dim yearNum As Integer = CInt(tyear)
                                ' The cell holds only a day number. The month comes from the start
                                ' of the period, or is the next month when the day is below the
                                ' start day. Months 1 and 2 belong to the calendar year
                                ' after tyear. For example, period "2.3~2.7" with day 5 in tyear
                                ' 2025 looks up 2026-02-05. A non-numeric tyear makes CInt throw,
                                ' and Export's Catch handles that.
                                Dim hd As New Date(If(mon1 < 3, yearNum + 1, yearNum), mon1, dayNum)
                                If holidayNames.ContainsKey(hd) Then
                                    If holidayNameStr <> "" Then holidayNameStr += ", "
                                    holidayNameStr += holidayNames(hd)
                                End If
                            End If
                        End If
                    End If
                Next

                SafePutField("휴" + hakki + fnum, If(holidayCount > 0, holidayCount.ToString(), ""))
                SafePutField("휴비" + hakki + fnum, holidayNameStr)
                ' 행 is always blanked; SafePutField turns the empty value into a single space.
                SafePutField("행" + hakki + fnum, "")
                SafePutField("교" + hakki + fnum, classDays)

                ' Keeps the wait form painting during the long field loop.
                Application.DoEvents()
            Next

            ' 학기 합계
            Dim totalClass As Integer = If(hakki = "1", days1Hakki, days2Hakki)
            SafePutField("수" + hakki + "합", totalClass.ToString())
            SafePutField("교" + hakki + "합", totalClass.ToString())

            ' Removes the template rows numbered above the last one filled, so the table has no
            ' empty periods.
            DeleteEmptyCalRows(hakki, fieldIndex, periodPrefix)
        End Sub

        ''' <summary>양식 1_2 전용: 학반이름 설정</summary>
        Private Sub FillHwp1Style(fp As FpSpread, hakki As String, periodPrefix As String)
            ' The text combines the school name, 초등학교 and the grade, for example "<school>초등학교
            ' 3학년".
            SafePutField("학반이름", schoolName & "초등학교 " & thak & "학년")
        End Sub

        ''' <summary>연속된 같은 월의 주 필드 셀을 세로로 병합합니다.</summary>
        Private Sub MergeMonthCells(fp As FpSpread, hakki As String, periodPrefix As String)
            If fp.Sheets.Count = 0 Then Exit Sub
            Dim sheet As SheetView = fp.ActiveSheet

            ' 기간이 입력된 데이터 행 수
            Dim headerLines As Integer = 0

            ' 1. 필드 개수 확인 (Max Field Index)
            For r As Integer = 0 To sheet.RowCount - 1
                Dim monthLabel As String = GetCellText(sheet, r, 0)
                If monthLabel.Contains("소계") OrElse monthLabel.Contains("합계") Then Exit For

                Dim period As String = GetCellText(sheet, r, 2)
                If period.Trim() <> "" Then
                    headerLines += 1
                End If
            Next

            ' 필드 개수만큼 순회
            Dim nowFieldIdx As Integer = 1
            While nowFieldIdx <= headerLines
                Dim startFieldIdx As Integer = nowFieldIdx

                Dim startFieldText As String = ""
                Try
                    ' Reads back what FillCalendar wrote. Empty labels were stored as a single
                    ' space, which Trim turns back into empty.
                    startFieldText = hwp.GetFieldText("주" + hakki + startFieldIdx.ToString("D2"))
                Catch ex As Exception
                End Try

                If String.IsNullOrEmpty(startFieldText.Trim()) Then
                    nowFieldIdx += 1
                Else
                    ' 2. 연속된 같은 월 찾기 
                    Dim spreadColCnt As Integer = 1

                    nowFieldIdx += 1

                    While nowFieldIdx <= headerLines

                        Dim nextFieldText As String = ""
                        Try
                            nextFieldText = hwp.GetFieldText("주" + hakki + nowFieldIdx.ToString("D2"))
                        Catch ex As Exception
                        End Try

                        ' Example: fields 01–03 all read "3월" and 04 reads "4월". The run length is
                        ' 3, so 01–03 are merged, and the next pass starts at 04.
                        If startFieldText = nextFieldText Then
                            spreadColCnt += 1
                            nowFieldIdx += 1
                        Else
                            Exit While
                        End If
                    End While

                    ' 3. 병합 수행 (병합 단위가 1보다 클 때만)
                    If spreadColCnt > 1 Then
                        Dim startFieldName As String = "주" + hakki + startFieldIdx.ToString("D2")
                        Try
                            ' 시작 필드로 이동
                            hwp.MoveToField(startFieldName, False, True, False)

                            ' 셀 블록 지정
                            hwp.Run("TableCellBlockExtendAbs")

                            ' 아래로 이동
                            For i As Integer = 1 To spreadColCnt - 1
                                hwp.Run("TableLowerCell")
                            Next

                            ' 병합 실행
                            hwp.Run("TableMergeCell")
                        Catch ex As Exception
                        End Try
                    End If
                End If
            End While

        End Sub

        ''' <summary>
        ''' 요약 필드: 제목, 학교행사일, 방학기간, 수업일수, 공휴일 요약
        ''' </summary>
        Private Sub FillSummaryFields(yangsik As String)
            ' Reads the main sheet by fixed row positions that match the eventNames array below.
            Dim sheet As SheetView = fpHaksa.ActiveSheet

            ' 표제 및 학년도, 학교명/학반이름
            SafePutField("제목", tyear + "학년도 주요 학사일정")
            SafePutField("학년도", tyear + "학년도")
            ' Other 1_x forms get the school name without the grade; 1_2 keeps what FillHwp1Style
            ' wrote; all other forms get the name with the grade in both fields.
            If yangsik.StartsWith("1") Then
                If yangsik <> "1_2" Then SafePutField("학반이름", schoolName + "초등학교 ")
            Else
                SafePutField("학교명", schoolName & "초등학교 " & thak & "학년")
                SafePutField("학반이름", schoolName & "초등학교 " & thak & "학년")
            End If

            ' 주요 행사일 (시트 행 순서 = 필드 인덱스 순서)
            Dim eventNames As String() = {
                "시업식", "입학식", "여름방학식", "여름개학식",
                "", "", "겨울방학식", "겨울개학식", "졸업식", "종업식"}
            ' Array position equals sheet row. Rows 4 and 5 have no event name and are skipped
            ' here, because they are read as term dates elsewhere. Example: row 0 "2025.3.4" with
            ' weekday "화" gives "2025.3.4 (화)".
            For row As Integer = 0 To 9
                If eventNames(row) = "" Then Continue For
                Dim eventDate As String = GetCellText(sheet, row, 2)   ' C열: 기간(날짜)
                Dim eventDay As String = GetCellText(sheet, row, 1)    ' B열: 요일
                If eventDate <> "" Then
                    SafePutField(eventNames(row), eventDate + " (" + eventDay + ")")
                End If
            Next

            ' 수업일수 (공통 + 양식별 비고)
            SafePutField("1학기수업일수", days1Hakki.ToString())
            SafePutField("2학기수업일수", days2Hakki.ToString())
            ' For form 2, this value is replaced below by the full sentence form.
            SafePutField("연간수업일수", (days1Hakki + days2Hakki).ToString())

            ' 여름방학 계산 (시트 기반, 0-based행: 2=여름방학식, 3=여름개학식)
            Dim summerStart As String = GetCellText(sheet, 2, 2)
            Dim summerEnd As String = GetCellText(sheet, 3, 2)
            If summerStart <> "" AndAlso summerEnd <> "" Then
                Dim sd As Date, ed As Date
                If TryParseDate(summerStart, sd) AndAlso TryParseDate(summerEnd, ed) Then
                    ' The day count is the plain difference. For example, 2025.7.25 to 2025.8.18
                    ' gives 24; the 휴비1합 text adds 1 and shows 25. Substring(5) drops a four-digit
                    ' year and its separator, so "2025.07.25" becomes "07.25".
                    Dim summerDays As Integer = CInt((ed - sd).TotalDays)
                    SafePutField("여름방학기간", summerStart + " ~ " + summerEnd)
                    SafePutField("여름방학기간수", summerDays & "일간")
                    SafePutField("여름방학기간비고", summerDays & "일간")
                    SafePutField("휴비1합", "※ 여름방학 : " & summerStart.Substring(5) & " - " & summerEnd.Substring(5) & " (" & (summerDays + 1) & "일간)")
                End If
            End If

            ' 겨울방학 계산 (시트 기반, 0-based행: 6=겨울방학식, 7=겨울개학식)
            Dim winterStart As String = GetCellText(sheet, 6, 2)
            Dim winterEnd As String = GetCellText(sheet, 7, 2)
            If winterStart <> "" AndAlso winterEnd <> "" Then
                Dim sd As Date, ed As Date
                If TryParseDate(winterStart, sd) AndAlso TryParseDate(winterEnd, ed) Then
                    ' Counted the same way as summer, without the +1, and only when both dates
                    ' parse.
                    Dim winterDays As Integer = CInt((ed - sd).TotalDays)
                    SafePutField("겨울방학기간", winterStart + " ~ " + winterEnd)
                    SafePutField("겨울방학기간비고", winterDays & "일간")
                End If
            End If

            ' 양식 2 전용: 연간수업일수(※ 수업일수 : 1학기 N일, 2학기 M일  계:N+M일)
            If yangsik = "2" Then
                SafePutField("연간수업일수", "※ 수업일수 : 1학기 " & days1Hakki & "일, 2학기 " & days2Hakki & "일  계:" & (days1Hakki + days2Hakki) & "일")
            End If

            ' 공휴일 분류
            FillHolidayBreakdown()
        End Sub

        ''' <summary>토요휴업일, 자율휴업일 필드 채우기</summary>
        Private Sub FillHolidayBreakdown()
            Dim sheet As SheetView = fpHaksa.ActiveSheet

            ' 1학기/2학기 분리 기준일
            Dim hakki2Start As Date
            ' The term boundary is read from row 4 column 2. If it doesn't parse, TryParseDate
            ' leaves MinValue and the fallback date below is used.
            TryParseDate(GetCellText(sheet, 4, 2), hakki2Start)
            Dim hakki2End As Date
            TryParseDate(GetCellText(sheet, 5, 2), hakki2End)
            If hakki2Start = Date.MinValue Then hakki2Start = New Date(CInt(tyear), 8, 17)
            If hakki2End = Date.MinValue Then hakki2End = hakki2Start.AddDays(1)

            Dim dates_1Sat As New List(Of String)
            Dim dates_2Sat As New List(Of String)
            Dim dates_1Opt As New List(Of String)
            Dim dates_2Opt As New List(Of String)
            Dim cnt_1Sat As Integer = 0
            Dim cnt_2Sat As Integer = 0
            Dim cnt_1Opt As Integer = 0
            Dim cnt_2Opt As Integer = 0

            For Each hd As Date In holidayDates
                ' Dates on or before the boundary count as term 1. A single date can count both as
                ' a Saturday and as a discretionary day.
                Dim isHakki1 As Boolean = (hd <= hakki2Start)
                Dim holName As String = If(holidayNames.ContainsKey(hd), holidayNames(hd), "")

                ' 토요일 휴업
                If hd.DayOfWeek = DayOfWeek.Saturday Then
                    If isHakki1 Then
                        cnt_1Sat += 1
                        dates_1Sat.Add(hd.ToString("MM.dd"))
                    Else
                        cnt_2Sat += 1
                        dates_2Sat.Add(hd.ToString("MM.dd"))
                    End If
                End If
                ' 자율(재량) 휴업
                If holName.Contains("재량") OrElse holName.Contains("학교장") Then
                    If isHakki1 Then
                        cnt_1Opt += 1
                        dates_1Opt.Add(hd.ToString("MM.dd"))
                    Else
                        cnt_2Opt += 1
                        dates_2Opt.Add(hd.ToString("MM.dd"))
                    End If
                End If
            Next

            ' 최종 필드 설정
            SafePutField("토요휴업일1", "1학기 - " + String.Join(", ", dates_1Sat))
            SafePutField("토요휴업일2", "2학기 - " + String.Join(", ", dates_2Sat))
            SafePutField("토요휴업일1비고", cnt_1Sat & "일")
            SafePutField("토요휴업일2비고", cnt_2Sat & "일")
            SafePutField("자율휴업일1", "1학기 - " + String.Join(", ", dates_1Opt))
            SafePutField("자율휴업일2", "2학기 - " + String.Join(", ", dates_2Opt))
            SafePutField("자율휴업일1비고", cnt_1Opt & "일")
            SafePutField("자율휴업일2비고", cnt_2Opt & "일")
            SafePutField("1학기자율휴업일", cnt_1Opt.ToString())
            SafePutField("2학기자율휴업일", cnt_2Opt.ToString())
        End Sub

        ''' <summary>달력 그리드에서 월별 수업일수를 자동 계산하여 필드에 채웁니다.</summary>
        Private Sub FillMonthlyStudyDays(fp As FpSpread, yr As Integer)
            If fp.Sheets.Count = 0 Then Exit Sub
            Dim sheet As SheetView = fp.ActiveSheet

            ' {월: 수업일수} 딕셔너리 빌드
            For r As Integer = 0 To sheet.RowCount - 1
                Dim monthLabel As String = GetCellText(sheet, r, 0)
                If monthLabel.Contains("소계") OrElse monthLabel.Contains("합계") Then Continue For

                Dim moo As Integer = 0
                ' Only labels ending in 월 count: "3월" gives 3, while a label such as "3월(1)" is
                ' skipped.
                If monthLabel.EndsWith("월") Then
                    Integer.TryParse(monthLabel.Replace("월", ""), moo)
                End If
                If moo = 0 Then Continue For

                Dim dd As Integer = 0
                ' A non-numeric class-day cell adds 0, but the month still gets a key and is
                ' written as "0".
                Integer.TryParse(GetCellText(sheet, r, 8), dd) ' I열: 수업일수
                If Not monthDays.ContainsKey(moo) Then monthDays(moo) = 0
                monthDays(moo) += dd
            Next

            ' 각 월 필드에 수업일수 채우기
            For Each kvp In monthDays
                ' Both terms write into the same field names. A month present in both grids ends
                ' with the sum of both terms, written by the later call.
                Dim fieldName As String = kvp.Key & "월수업일수"
                ' Each call rewrites every month collected so far, including months from the
                ' earlier call.
                SafePutField(fieldName, kvp.Value.ToString())
            Next
        End Sub

#Region "한글 필드 조작 유틸"

        ''' <summary>사용하지 않는 기간 행을 한글 테이블에서 삭제</summary>
        Private Sub DeleteEmptyCalRows(hakki As String, lastFilledField As Integer, periodPrefix As String)
            Dim maxField As Integer = 0
            ' Searches from 35 downward for the highest period field that exists in the template.
            ' Numbers above 35 are never considered.
            For fnum As Integer = 35 To 1 Step -1
                Try
                    If hwp.FieldExist(periodPrefix + hakki + fnum.ToString("D2")) Then
                        maxField = fnum : Exit For
                    End If
                Catch
                End Try
            Next

            ' 사용하지 않는 행 삭제
            For v As Integer = maxField To lastFilledField + 1 Step -1
                Dim fnum As String = v.ToString("D2")
                Try
                    Dim cellText As String = Trim(hwp.GetFieldText(periodPrefix + hakki + fnum))
                    If cellText = "" OrElse cellText = " " Then
                        hwp.MoveToField(periodPrefix + hakki + fnum, False, True, False)
                        hwp.Run("TableDeleteRow")
                    End If
                Catch
                End Try
            Next
        End Sub

        ''' <summary>달력 표를 한 페이지에 맞추기 위해 크기 조절</summary>
        Private Sub AdjustTableSize(periodPrefix As String)
            Try
                ' The first term's first period cell anchors the block selection, which runs to
                ' the bottom of the column.
                Dim startField As String = periodPrefix + "101"
                hwp.MoveToField(startField, False, True, False)
                hwp.Run("TableCellBlockExtendAbs")
                hwp.Run("TableColPageDown")

                Dim initialPageCount As Integer = hwp.PageCount
                ' Applies up to 15 resize steps. The first step that raises the page count is
                ' undone with one TableResizeUp, and the loop stops there.
                For i As Integer = 1 To 15
                    hwp.Run("TableResizeDown")
                    If hwp.PageCount > initialPageCount Then
                        hwp.Run("TableResizeUp")
                        Exit For
                    End If
                Next

                ' Puts the cursor back at the top of the table. Any error leaves the table as it
                ' is and the export goes on.
                hwp.MoveToField(startField, False, True, False)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' 한글 필드에 빈 문자열 방어 처리 후 값 설정
        ''' </summary>
        Private Sub SafePutField(fieldName As String, value As String)
            Try
                ' An empty or Nothing value becomes a single space. Failures, such as a field the
                ' chosen template lacks, are ignored, so each template can use any subset of the
                ' fields.
                hwp.PutFieldText(fieldName, If(String.IsNullOrEmpty(value), " ", value))
            Catch
            End Try
        End Sub

#End Region

#Region "스프레드 셀 읽기 헬퍼"

        ''' <summary>스프레드 셀 값을 문자열로 반환하는 안전 헬퍼</summary>
        Private Function GetCellText(sheet As SheetView, row As Integer, col As Integer) As String
            ' Out-of-range cells give "", so the fixed-position reads on a short sheet return
            ' empty instead of throwing. The stored Value is converted, not the displayed text.
            If row < 0 OrElse row >= sheet.RowCount OrElse col < 0 OrElse col >= sheet.ColumnCount Then Return ""
            Dim val = sheet.Cells(row, col).Value
            Return If(val Is Nothing, "", val.ToString())
        End Function

        ''' <summary>"M.d~M.d" 형식에서 시작월(M)을 추출</summary>
        Private Function GetMonthFromPeriod(period As String) As String
            If String.IsNullOrEmpty(period) Then Return ""
            ' Example: "3.4~3.8" gives "3". Text with no dot, or a leading dot, gives "".
            Dim dotIdx As Integer = period.IndexOf(".")
            If dotIdx > 0 Then Return period.Substring(0, dotIdx)
            Return ""
        End Function

        ''' <summary>날짜 문자열 "yyyy.M.d" 또는 "yyyy-M-d" 형식을 Date로 변환</summary>
        Private Function TryParseDate(dateStr As String, ByRef result As Date) As Boolean
            ' The result is reset to MinValue even on failure, which the MinValue fallback in
            ' FillHolidayBreakdown relies on.
            result = Date.MinValue
            If String.IsNullOrEmpty(dateStr) Then Return False
            ' "2026.5.6" 또는 "2026-5-6" 형식 지원
            Dim parts = dateStr.Replace("-", ".").Split("."c)
            If parts.Length < 3 Then Return False
            Dim y As Integer, m As Integer, d As Integer
            ' Only the first three parts are used, so "2025.3.4.월" parses. Integer.TryParse
            ' accepts surrounding spaces, so "2025. 3. 4" works too. Impossible dates such as 2.30
            ' throw in the Date constructor and return False.
            If Integer.TryParse(parts(0), y) AndAlso Integer.TryParse(parts(1), m) AndAlso Integer.TryParse(parts(2), d) Then
                Try
                    result = New Date(y, m, d)
                    Return True
                Catch
                    Return False
                End Try
            End If
            Return False
        End Function

#End Region

    End Class

End Namespace
