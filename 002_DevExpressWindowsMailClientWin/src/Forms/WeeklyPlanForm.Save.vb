' Saves edits from a weekly lesson grid to the database one period at a time, turns the current
' week into weekday dates, and gathers the grid into a model that is rendered as HTML and
' uploaded. SaveCellRowToDb reads one period block through SafeCellText and dates it with
' ComputeCellDate. It then clears or writes the record through one of two storage paths chosen by
' WeeklyMode, and mirrors the result into currentData. OnContextWebPage drives ExportWebPage,
' which fetches addresses, renders BuildWebPageData's output and uploads it. All methods share
' form state such as currentWeek, weekRanges, tyear and hakki; the bulk export changes currentWeek
' and restores it afterwards.
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly

Namespace Forms
Partial Public Class WeeklyPlanForm
    Inherits EduXtraForm

#Region " 필드 "

#End Region

#Region " 저장 "

    ''' <summary>셀 한 교시 저장 (요일 + 교시 기반)</summary>
    Private Sub SaveCellRowToDb(dayIndex As Integer, period As Integer)
        ' isSavingCell stays true for the whole save and is reset in Finally, so it is cleared
        ' even after an early Return or an exception.
        Try
            isSavingCell = True
            Dim s As FarPoint.Win.Spread.SheetView = PlanSpread.ActiveSheet

            ' Each period is a block of rows starting at PeriodTop: subject on the top row,
            ' learning content one row below, page two rows below. Materials come from one shared
            ' row for the whole day column.
            Dim col As Integer = DayCol(dayIndex)
            Dim topRow As Integer = PeriodTop(period)

            Dim subjectCode As String = SafeCellText(s, topRow, col)
            ' unitName, chasi and noteVal are never read from the grid here, so they are always
            ' empty, yet they still feed the emptiness test and both storage calls.
            Dim unitName As String = ""
            Dim learningContent As String = SafeCellText(s, topRow + 1, col)
            Dim chasi As String = ""
            Dim page As String = SafeCellText(s, topRow + 2, col)
            Dim materialVal As String = SafeCellText(s, MaterialRow(), col)
            Dim noteVal As String = ""

            ' 날짜 자동계산
            Dim computedDate As String = ComputeCellDate(dayIndex)
            ' Without a date nothing is written, and the footer shows a warning instead of an
            ' exception being raised.
            If computedDate = "" Then
                footerLabel.Text = "  ⚠ 저장 실패: 주차 시작일 계산 불가"
                Return
            End If

            Dim dayName As String = WeeklyPlanData.GetDayName(dayIndex)

            ' Because three of the fields are always empty, this test in effect depends only on
            ' subject, content, page and material.
            Dim isEmpty As Boolean = (subjectCode = "" AndAlso unitName = "" AndAlso
                                       learningContent = "" AndAlso chasi = "" AndAlso
                                       page = "" AndAlso materialVal = "" AndAlso noteVal = "")

            If isEmpty Then
                Try
                    ' In this mode a cleared cell is stored as an override row with every field
                    ' blank and the final flag True. The other mode deletes the fixed-time record
                    ' for that date and period.
                    If WeeklyMode.Is기존형태() Then
                        LanleNixDb.Save주간override(thak, tban, hakki, tyear, currentWeek, dayName, period,
                                "", "", "", "", "", "", "", "", True)
                    Else
                        LanleNixDb.Delete교과고정시간(thak, hakki, tyear, computedDate, period, tban)
                    End If
                Catch ex As Exception
                    ' On a storage failure the in-memory lesson is left unchanged, so it still
                    ' matches what the database holds.
                    footerLabel.Text = "  ⚠ 저장 실패: " & ex.Message
                    Return
                End Try

                ' The cached lesson is blanked rather than removed, so later GetLesson calls still
                ' find an entry, now with IsFixed False.
                Dim _delEntry As PeriodLesson = If(currentData IsNot Nothing, currentData.GetLesson(dayIndex, period), Nothing)
                If _delEntry IsNot Nothing Then
                    _delEntry.SubjectCode = "" : _delEntry.UnitName = ""
                    _delEntry.LearningContent = "" : _delEntry.Chasi = ""
                    _delEntry.Page = "" : _delEntry.Material = "" : _delEntry.Note = ""
                    _delEntry.IsFixed = False
                End If
                footerLabel.Text = $"  ✓ 삭제됨  |  {dayName}({computedDate}) {period}교시"
                Return
            End If

            ' cls is the first character of the subject code unless that character is a space. For
            ' example, a code starting "X" gives "X", while " Y" gives "". The database gets both
            ' values, but the cached entry stores cls as SubjectCode.
            Dim cls As String = ""
            If subjectCode.Length > 0 Then
                Dim first1 As String = subjectCode.Substring(0, 1)
                If first1 <> " " Then cls = first1
            End If

            If WeeklyMode.Is기존형태() Then
                LanleNixDb.Save주간override(thak, tban, hakki, tyear, currentWeek, dayName, period,
                        subjectCode, cls, unitName, learningContent, chasi, page, materialVal, noteVal, False)
            Else
                ' Fields this grid doesn't edit are passed as a literal 0 and four blank strings.
                ' The record is keyed by the computed date, period and tban.
                LanleNixDb.Save교과고정시간Full(thak, hakki, tyear, computedDate, dayName, period,
                        subjectCode, cls, unitName, learningContent, 0, chasi, page, materialVal,
                        "", "", "", "", noteVal, tban)
            End If

            If currentData IsNot Nothing Then
                Dim entry As PeriodLesson = currentData.GetLesson(dayIndex, period)
                ' A missing lesson is created and appended so that later GetLesson calls for this
                ' day and period return it.
                If entry Is Nothing Then
                    entry = New PeriodLesson With
                    {
                        .DayIndex = dayIndex, .DayName = dayName, .Period = period
                    }
                    currentData.Lessons.Add(entry)
                End If
                entry.SubjectCode = cls
                entry.UnitName = unitName : entry.LearningContent = learningContent
                entry.Chasi = chasi : entry.Page = page : entry.Material = materialVal
                entry.Note = noteVal : entry.IsFixed = True
            End If

            ' Refreshes the footer table at offset FOOT_SISU. A failure here is swallowed so that
            ' a save that already succeeded still reports success.
            Try : FillSisuTable(s, FooterStartRow() + FOOT_SISU) : Catch : End Try
            ' This branch can run with a blank subject when only content, page or material was
            ' filled, which is why the placeholder text is shown.
            footerLabel.Text = $"  ✓ 저장됨  |  {dayName}({computedDate}) {period}교시  |  {If(subjectCode <> "", subjectCode, "(빈 셀)")}"
        Catch ex As Exception
            footerLabel.Text = "  ⚠ 저장 실패: " & ex.Message
            Debug.WriteLine("SaveCellRowToDb 오류: " & ex.Message)
        Finally
            isSavingCell = False
        End Try
    End Sub

    ''' <summary>
    ''' Returns trimmed text, or "" when the value is Nothing or the cell access throws, so callers
    ''' compare with "" without null checks.
    ''' </summary>
    Private Function SafeCellText(s As FarPoint.Win.Spread.SheetView, row As Integer, col As Integer) As String
        Try
            Dim val As Object = s.Cells(row, col).Value
            If val Is Nothing Then Return ""
            Return val.ToString().Trim()
        Catch : Return "" : End Try
    End Function

    ''' <summary>열 dayIndex에 해당하는 날짜 문자열 반환 (yyyy-MM-dd)</summary>
    Private Function ComputeCellDate(dayIndex As Integer) As String
        ' currentWeek is a 1-based index into weekRanges. A missing list or out-of-range week
        ' returns "", which every caller treats as having no date.
        If weekRanges Is Nothing OrElse currentWeek < 1 OrElse currentWeek > weekRanges.Count Then Return ""
        Dim wr As WeekRange = weekRanges(currentWeek - 1)
        If String.IsNullOrEmpty(wr.StartMd) Then Return ""

        ' StartMd must split on "." into exactly two integer parts, month then day; anything else
        ' yields "".
        Dim parts() As String = wr.StartMd.Split("."c)
        If parts.Length <> 2 Then Return ""
        Dim mo, da As Integer
        If Not Integer.TryParse(parts(0), mo) OrElse Not Integer.TryParse(parts(1), da) Then Return ""

        Dim yr As Integer = 0
        Integer.TryParse(tyear, yr)
        If yr = 0 Then Return ""

        Try
            ' In a second semester (hakki containing "2"), a start month of 1 or 2 falls in the
            ' next calendar year after tyear.
            Dim hy As Integer = yr
            If hakki.Contains("2") AndAlso mo <= 2 Then hy = yr + 1
            Dim d As New Date(hy, mo, da)
            ' (DayOfWeek + 6) Mod 7 is the number of days back to Monday. A Wednesday (3) steps
            ' back 2 days, and a Sunday (0) steps back 6 days to the previous Monday.
            Dim monday As Date = d.AddDays(-((CInt(d.DayOfWeek) + 6) Mod 7))
            ' dayIndex 0 is Monday; BuildWebPageData passes 0 to 4. An impossible month or day
            ' makes the Date constructor throw, which returns "".
            Return monday.AddDays(dayIndex).ToString("yyyy-MM-dd")
        Catch
            Return ""
        End Try
    End Function

#End Region

#Region " 웹으로출력 / HTML저장 / 일괄출력 콜백 "

    ''' <summary>
    ''' The cursor is reset in Finally even if the export throws. An empty url means ExportWebPage
    ''' has already reported the failure.
    ''' </summary>
    Private Sub OnContextWebPage(sender As Object, e As EventArgs)
        Dim url As String = ""
        Me.Cursor = Cursors.WaitCursor
        Try
            url = ExportWebPage()
        Finally
            Me.Cursor = Cursors.Default
        End Try
        If url = "" Then Return

        ' Clipboard and browser failures are ignored, so the message box still shows the address.
        Try : Clipboard.SetText(url) : Catch : End Try
        footerLabel.Text = "  ✓ 웹페이지 주소 복사됨: " & url

        ' 바로 접속 — http(s) 주소는 기본 브라우저가 받아 엽니다.
        Try
            ' UseShellExecute True hands the address to the shell's default handler instead of
            ' running it as a program.
            Process.Start(New ProcessStartInfo(url) With {.UseShellExecute = True})
        Catch : End Try

        Utils.EduMsg.Show("웹페이지를 만들었습니다 — 주소가 복사됐습니다." & vbCrLf & url,
                          "웹페이지 링크", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' 주간학습정리를 웹페이지로 만들어 서버에 올립니다.
    ''' 성공 시 접속 주소를, 실패 시 빈 문자열을 반환합니다.
    ''' silent=True 이면 안내창을 띄우지 않습니다.
    ''' </summary>
    Private Function ExportWebPage(Optional silent As Boolean = False) As String
        Try
            ' If(x, "") turns Nothing into "" before Trim is called, so a missing setting doesn't
            ' throw.
            Dim currentSchool As String = If(AppSettings.gSchool, "").Trim()
            Dim currentCity As String = If(AppSettings.gCity, "").Trim()
            If currentSchool = "" OrElse currentSchool = "이지에듀" Then
                If Not silent Then Utils.EduMsg.Show("학교 등록 후 사용할 수 있습니다. (시작화면에서 학교 등록)",
                                   "웹페이지 링크", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return ""
            End If

            ' 키·주소를 확보하고, HTML을 만들어 올립니다.
            Dim urls = Services.EduApiClient.GetWeeklyPageUrls(currentCity, currentSchool, tyear, thak, tban, currentWeek)
            ' Nothing means the server call failed. Otherwise Item1 is the upload target and Item2
            ' is the address returned to the caller.
            If urls Is Nothing Then
                If Not silent Then Utils.EduMsg.Show("서버 연결에 실패했습니다. 잠시 후 다시 시도해 주세요.",
                                   "웹페이지 링크", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return ""
            End If
            ' The HTML is built only after the addresses are obtained, so nothing is rendered when
            ' the server is unreachable.
            Dim html As String = WeeklyWebExporter.BuildHtml(BuildWebPageData())
            If Not Services.EduApiClient.UploadWeeklyHtml(urls.Item1, html) Then
                If Not silent Then Utils.EduMsg.Show("웹페이지 올리기에 실패했습니다. 잠시 후 다시 시도해 주세요.",
                                   "웹페이지 링크", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return ""
            End If
            Return urls.Item2
        Catch ex As Exception
            ' Exceptions are reported only in the footer, whether or not silent is set.
            footerLabel.Text = "  ⚠ 웹페이지 생성 오류: " & ex.Message
            Return ""
        End Try
    End Function

    ''' <summary>주간학습정리 화면 내용을 WeeklyWebPageData 로 수집합니다.</summary>
    Private Function BuildWebPageData() As WeeklyWebPageData
        ' Copies header values and then builds exactly one lesson list per weekday, in order,
        ' because both the holiday path and the normal path add one list per day. It then adds
        ' home-notice lines, filled footer slots and the anniversary row.
        Dim data As New WeeklyWebPageData
        Dim s As FarPoint.Win.Spread.SheetView = PlanSpread.ActiveSheet
        Dim f As Integer
        Dim gajeong As String, anniv As String
        Dim tbl As DataTable
        Dim holidayMap As New Dictionary(Of String, String)
        Dim col As Integer
        Dim topRow, nRows As Integer
        Dim subject, content, chasi As String

        data.School = If(AppSettings.gSchool, "")
        data.Hak = thak : data.Ban = tban : data.Hakki = hakki : data.Year = tyear
        data.Week = currentWeek
        ' StartMd and EndMd stay unset when currentWeek is outside weekRanges.
        If weekRanges IsNot Nothing AndAlso currentWeek >= 1 AndAlso currentWeek <= weekRanges.Count Then
            data.StartMd = weekRanges(currentWeek - 1).StartMd
            data.EndMd = weekRanges(currentWeek - 1).EndMd
        End If
        data.Dajim = If(PledgeTextBox.Text, "").Trim()
        data.Book  = If(txtBookOfWeek.Text, "").Trim()

        ' 공휴일 (날짜 → 휴일명)
        Try
            ' Lookups below use ComputeCellDate strings, so a holiday matches only if its text
            ' equals the yyyy-MM-dd form. A load failure leaves the map empty, and every day is
            ' then treated as a school day.
            tbl = LanleNixDb.Get공휴일(thak)
            If tbl IsNot Nothing Then
                For Each r As DataRow In tbl.Rows
                    holidayMap(r("날짜").ToString()) = r("휴일명").ToString()
                Next
            End If
        Catch : End Try

        For f = 0 To 4
            ' 날짜
            Dim dayDate As String = ComputeCellDate(f)
            data.DayDates(f) = dayDate

            ' ★ 공휴일 → 해당 열은 휴일 한 줄만 표시
            Dim dayLessons As New List(Of WebLesson)

            ' An empty date never matches a holiday, so that day falls through to normal period
            ' handling.
            If dayDate <> "" AndAlso holidayMap.ContainsKey(dayDate) Then
                dayLessons.Add(New WebLesson With {.Subject = "휴일", .Content = "★ " & holidayMap(dayDate) & " — 즐거운 휴일 보내세요!"})
                data.Days.Add(dayLessons)
                Continue For
            End If

            ' 교시
            col = DayCol(f)
            nRows = periodsPerDay

            For p = 1 To nRows
                topRow = PeriodTop(p)
                ' Stops once a block's page row would reach the grid's row count, so a
                ' periodsPerDay larger than the grid doesn't read past it.
                If topRow + 2 >= s.RowCount Then Exit For

                subject = SafeCellText(s, topRow, col)
                content = SafeCellText(s, topRow + 1, col)

                ' ★ 과목·내용이 모두 빈 교시는 건너뜀
                If subject = "" AndAlso content = "" Then
                    Continue For
                End If

                chasi = ""
                ' Chasi comes from the subject cell's Tag, not its value; a Nothing Tag gives "".
                Try : chasi = If(s.Cells(topRow, col).Tag, "").ToString().Trim() : Catch : End Try

                dayLessons.Add(New WebLesson With {.Subject = subject, .Content = content, .Chasi = chasi, .Page = SafeCellText(s, topRow + 2, col)})
            Next

            ' 준비물 (첫 번째 레슨에 넣음)
            Dim imsiMul As String = SafeCellText(s, MaterialRow(), col)
            ' Materials are attached only to the first lesson of the day and are dropped when the
            ' day has no lessons.
            If imsiMul <> "" AndAlso dayLessons.Count > 0 Then
                dayLessons(0).Material = imsiMul
            End If

            ' ★ 2교시 이상이고 모든 교시가 과목 1글자 + 내용·준비물 없음이면 과목 글자를 합쳐서 휴일 1줄
            If dayLessons.Count >= 2 Then
                Dim isAllFiller As Boolean = True
                For Each ll In dayLessons
                    If ll.Subject.Replace(" ", "").Length <> 1 OrElse (If(ll.Content, "") <> "") OrElse (If(ll.Material, "").Trim() <> "") Then
                        isAllFiller = False : Exit For
                    End If
                Next
                If isAllFiller Then
                    Dim merged As String = "" : For Each ll In dayLessons : merged &= ll.Subject.Replace(" ", "") : Next
                    dayLessons.Clear()
                    dayLessons.Add(New WebLesson With {.Subject = "휴일", .Content = "★ " & merged & " — 즐거운 휴일 보내세요!"})
                End If
            End If

            data.Days.Add(dayLessons)
        Next

        ' 가정통신
        f = FooterStartRow()
        ' Line breaks are normalised to LF before splitting; each line is trimmed and blank lines
        ' are skipped.
        gajeong = GajeongTextFromRows(s, f)
        If gajeong <> "" Then
            For Each ln As String In gajeong.Replace(vbCrLf, vbLf).Split(vbLf.Chars(0))
                If ln.Trim() <> "" Then data.Gajeong.Add(ln.Trim())
            Next
        End If

        ' 푸터 슬롯 5개 (슬롯마다 두 행)
        Dim sm As Integer = 0
        ' Five slots of two rows each, read from column 1 starting at f. A slot whose top row is
        ' empty is skipped and its bottom row is not read.
        Do While sm <= 4
            Dim valTop As String = SafeCellText(s, f + sm * 2, 1)
            If Not valTop = "" Then
                Dim valBot As String = SafeCellText(s, f + sm * 2 + 1, 1)
                data.Extras.Add(Tuple.Create(FooterLabelOf(footerSlots(sm)), valTop, valBot))
            End If
            sm += 1
        Loop

        ' The anniversary row sits at the fixed offset FOOT_ANNIV and is added last, with an empty
        ' third value.
        anniv = SafeCellText(s, f + FOOT_ANNIV, 1)
        If anniv <> "" Then data.Extras.Add(Tuple.Create("기념일", anniv, ""))

        Return data
    End Function

#End Region

#Region " 우클릭 콜백 "

    Private Sub OnContextHtmlExport(sender As Object, e As EventArgs)
        Try
            ' ★ 바로 HTML 저장
            Dim vexp As WeeklyVertHwpExporter = NewVertExporter()
            ' Success is judged only by LastHtmlPath being non-empty and the file existing, not by
            ' a return value.
            vexp.Export(True, False, False)
            Dim htmlPath As String = vexp.LastHtmlPath
            If htmlPath <> "" AndAlso IO.File.Exists(htmlPath) Then
                Utils.EduMsg.Show("HTML 파일로 저장했습니다." & vbCrLf & htmlPath, "HTML로 저장", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                Utils.EduMsg.Show("HTML 저장에 실패했습니다.", "HTML로 저장", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            Utils.EduMsg.Show("HTML 저장 오류: " & ex.Message, "HTML로 저장", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub OnContextAllWeeksExport(sender As Object, e As EventArgs)
        Dim orig As Integer = currentWeek
        Try
            ' Exports run from the current week through maxWeek inclusive; for example, week 3 to
            ' week 20 gives 18 files.
            Dim totalCount As Integer = maxWeek - orig + 1
            Dim dr = Utils.EduMsg.Show(
                $"{orig}주 ~ {maxWeek}주 전체를 한글파일로 일괄 변환합니다." & vbCrLf & $"(총 {totalCount}개, 시간이 걸릴 수 있습니다)",
                "전체 주 일괄 한글변환", MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
            If dr <> DialogResult.OK Then Return

            Dim cnt As Integer = 0
            Dim failed As String = ""
            For wk As Integer = orig To maxWeek
                ' The week's data is loaded before the exporter is created, so each export
                ' reflects that week.
                currentWeek = wk : LoadWeekData()
                Try
                    Dim vexp As WeeklyVertHwpExporter = NewVertExporter()
                    ' cnt counts only weeks that exported without an exception; failed weeks are
                    ' skipped and listed in the closing message.
                    vexp.Export(False, True, False) : cnt += 1
                Catch exW As Exception
                    failed &= vbCrLf & wk & "주: " & exW.Message
                End Try
            Next
            Utils.EduMsg.Show($"일괄 변환 완료: {cnt}개 주차" & If(failed <> "", vbCrLf & "실패:" & failed, "") & vbCrLf & "한글출력자료 폴더를 확인하세요.", "전체 주 일괄 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            Utils.EduMsg.Show("일괄 변환 오류: " & ex.Message, "전체 주 일괄 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Finally also runs after a cancelled dialog, so the original week is reloaded even
            ' when nothing was exported; a failed reload is ignored.
            currentWeek = orig : Try : LoadWeekData() : Catch : End Try
        End Try
    End Sub

    Private Sub OnContextBackup(sender As Object, e As EventArgs)
        Try
            ' An empty path is treated as failure; an exception is shown separately as an error.
            Dim backupPath As String = LanleNixDb.BackupDatabase()
            If backupPath <> "" Then
                Utils.EduMsg.Show("자료를 백업했습니다." & vbCrLf & backupPath, "자료 백업", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                Utils.EduMsg.Show("백업에 실패했습니다.", "자료 백업", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            Utils.EduMsg.Show("백업 오류: " & ex.Message, "자료 백업", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

    Protected Overrides Sub Dispose(disposing As Boolean)
        ' Releases the designer components before the base form disposes itself.
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
