' Overlays grade-event data onto the active curriculum sheet and can undo that overlay.
' FillEventRows picks rows whose header carries the event background colour and reads a month.day
' and period from the header text. It matches those rows against the grade event table, saves each
' row's original data cells into _행사원본 keyed by row index, then writes the event fields into
' columns that depend on the layout. The two restore functions write saved snapshots back in
' place. RunEventSafeCheck logs how many "행사" markers the JSON holds before and after restoring,
' then calls FillEventRows again.
Imports FarPoint.Win.Spread

Namespace Forms
Partial Public Class EduCurriculumEditForm
    Inherits EduXtraForm

    ' 현재 과목명 — 과목 전환 시 행사 채움 판단용


    ''' <summary>행사 행: 학년 행사 자료로 행사 셀을 채우고 편집 가능한 열만 남겨 잠금</summary>
    Private Sub FillEventRows()
        If fpSpread.Sheets.Count = 0 Then Return
        Dim sv As SheetView = fpSpread.ActiveSheet
        ' 왜 남기나: 마킹→재호출 과정 추적. 평소엔 꺼서 무해.
        RowTrace시작("FillEventRows (" & currentSubject & ")")
        ' Any exception that escapes the row loop is swallowed, so filling stops at that row and
        ' rows filled before it keep their event values.
        Try
            Dim dt As DataTable = Data.EasyEduDb.Get학년행사(thak)
            ' A missing or empty event table leaves the sheet untouched.
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return
            ' Row 0 is skipped; scanning starts at row 1.
            For r As Integer = 1 To sv.RowCount - 1
                Try
                    If sv.RowHeader.Columns.Count = 0 Then Continue For
                    ' Colours are compared by ARGB value rather than with Color equality, which
                    ' would also compare colour names.
                    If sv.RowHeader.Cells(r, 0).BackColor.ToArgb() <> AppSettings.ClrEventBg.ToArgb() Then Continue For
                Catch
                    Continue For
                End Try
                Dim headerText As String = ""
                Try : headerText = sv.RowHeader.Cells(r, 0).Value.ToString().Trim() : Catch : Continue For : End Try
                If headerText = "" Then Continue For
                If _rowTrace IsNot Nothing Then _rowTrace.AppendLine($"  행사채움 r{r}: {headerText}")
                Dim monthDayStr As String = ""
                Dim periodNum As Integer = 0
                Try
                    Dim p As String = headerText
                    ' Header "3.15(화)-2" gives periodNum 2 and p "3.15(화)", and the bracket cut
                    ' then leaves "3.15"; a header with no dash after its first character keeps
                    ' periodNum 0 and is skipped below.
                    Dim dashIdx As Integer = p.LastIndexOf("-"c)
                    If dashIdx > 0 Then
                        Integer.TryParse(p.Substring(dashIdx + 1), periodNum)
                        p = p.Substring(0, dashIdx)
                    End If
                    Dim parenIdx As Integer = p.IndexOf("("c)
                    If parenIdx > 0 Then p = p.Substring(0, parenIdx)
                    monthDayStr = p.Trim()
                Catch : Continue For : End Try
                If monthDayStr = "" OrElse periodNum <= 0 Then Continue For
                Dim formattedDate As String = ""
                Try
                    Dim mdParts() As String = monthDayStr.Split("."c)
                    If mdParts.Length = 2 Then
                        Dim mm As Integer = 0, dd As Integer = 0
                        Integer.TryParse(mdParts(0), mm) : Integer.TryParse(mdParts(1), dd)
                        ' An empty tyear falls back to the current year; a non-numeric tyear makes
                        ' CInt throw, and the Catch skips the row.
                        Dim calYear As Integer = CInt(If(tyear <> "", tyear, DateTime.Now.Year.ToString()))
                        ' January and February belong to the next calendar year, so with tyear N,
                        ' "2.10" becomes N+1-02-10 while "3.4" becomes N-03-04.
                        If mm <= 2 Then calYear += 1
                        ' If the text does not split into exactly two parts, formattedDate stays
                        ' empty and no event date can match it.
                        formattedDate = $"{calYear}-{mm:D2}-{dd:D2}"
                    End If
                Catch : Continue For : End Try
                For Each drEvent As DataRow In dt.Rows
                    Dim edt As DateTime
                    ' Event dates are parsed with the current culture and compared as yyyy-MM-dd
                    ' text, so any time part is ignored.
                    If Not DateTime.TryParse(drEvent("날짜").ToString(), edt) Then Continue For
                    If edt.ToString("yyyy-MM-dd") <> formattedDate Then Continue For
                    Dim sNum As Integer = 0, [eNum] As Integer = 0
                    ' The "교시" suffix is stripped before parsing; text that still does not parse
                    ' leaves 0.
                    Integer.TryParse(drEvent("시작시간").ToString().Replace("교시", "").Trim(), sNum)
                    Integer.TryParse(drEvent("종료시간").ToString().Replace("교시", "").Trim(), [eNum])
                    ' A missing or smaller end period makes a single-period event; start "3교시"
                    ' with an empty end matches only period 3.
                    If [eNum] < sNum Then [eNum] = sNum
                    ' The period range is inclusive at both ends.
                    If periodNum < sNum OrElse periodNum > [eNum] Then Continue For
                    ' 행사로 덮기 전에 이 행의 원본 데이터를 기억 (저장 전 복원용)
                    If Not _행사원본.ContainsKey(r) Then
                        ' A snapshot is taken only the first time a row is matched, so refilling
                        ' an already-filled row keeps the pre-event values rather than the event
                        ' text.
                        Dim d As New Dictionary(Of Integer, Object)
                        For Each dc As Integer In CurDataCols()
                            If dc < sv.ColumnCount Then
                                Try : d(dc) = sv.Cells(r, dc).Value : Catch : End Try
                            End If
                        Next
                        _행사원본(r) = d
                    End If
                    ' 행사를 채우기 전에 이 행의 데이터셀을 먼저 비운다
                    For Each dc As Integer In CurDataCols()
                        ' Only data columns that exist in the sheet are cleared, which stops
                        ' earlier values showing through beside the event fields.
                        If dc < sv.ColumnCount Then
                            Try : sv.Cells(r, dc).Value = Nothing : Catch : End Try
                        End If
                    Next
                    ' 행사명→학습주제→영역→적용과목→관련영역1~3
                    Dim eventName As String = drEvent("행사명").ToString()
                    Dim topicName As String = drEvent("학습주제").ToString()
                    Dim areaName As String = drEvent("영역").ToString()
                    Dim subjectName As String = drEvent("적용과목").ToString()
                    Dim relArea1 As String = ""
                    Dim relArea2 As String = ""
                    Dim relArea3 As String = ""
                    Try
                        ' The related-area columns are optional in the event table and default to
                        ' empty.
                        If drEvent.Table.Columns.Contains("관련영역1") Then relArea1 = drEvent("관련영역1").ToString()
                        If drEvent.Table.Columns.Contains("관련영역2") Then relArea2 = drEvent("관련영역2").ToString()
                        If drEvent.Table.Columns.Contains("관련영역3") Then relArea3 = drEvent("관련영역3").ToString()
                    Catch : End Try
                    ' Content uses the learning topic and falls back to the event name when the
                    ' topic is blank.
                    Dim contentText As String = If(String.IsNullOrWhiteSpace(topicName), eventName, topicName)  ' 학습내용
                    ' 교과 전용 열 — 비고/차시/쪽수/준비물/평가계획/학습활동
                    Dim remarkText As String = "" : Dim lessonText As String = "" : Dim pageText As String = ""
                    Dim preparationText As String = "" : Dim assessmentPlanText As String = ""
                    Dim lessonPlanText As String = ""   ' 학습활동
                    Try
                        If drEvent.Table.Columns.Contains("비고") Then remarkText = drEvent("비고").ToString()
                        If drEvent.Table.Columns.Contains("차시") Then lessonText = drEvent("차시").ToString()
                        If drEvent.Table.Columns.Contains("쪽수") Then pageText = drEvent("쪽수").ToString()
                        If drEvent.Table.Columns.Contains("준비물") Then preparationText = drEvent("준비물").ToString()
                        If drEvent.Table.Columns.Contains("평가계획") Then assessmentPlanText = drEvent("평가계획").ToString()
                        If drEvent.Table.Columns.Contains("학습활동") Then lessonPlanText = drEvent("학습활동").ToString()
                    Catch : End Try
                    ' ---------- 양식별 위치 ----------
                    If Is창체양식() Then
                        ' 창체: 1=행사명 / 3=학습내용 / 4=차시 / 5=영역 / 10~12=관련영역
                        Try : sv.Cells(r, 1).Value = eventName : Catch : End Try
                        Try : sv.Cells(r, 3).Value = contentText : Catch : End Try
                        ' The lesson count is written as period over period; period 3 gives "3/3".
                        Try : sv.Cells(r, 4).Value = periodNum & "/" & periodNum : Catch : End Try
                        If String.IsNullOrEmpty(areaName) Then
                            ' A blank area is derived from the applied subject, and a result
                            ' outside the three handled cases leaves column 5 unwritten.
                            Select Case DevExpress.WindowsMailClient.Win.Modules.ChangcheRule.영역판정(subjectName)
                                Case DevExpress.WindowsMailClient.Win.Modules.창체영역.자율 : areaName = "자율자치활동"
                                Case DevExpress.WindowsMailClient.Win.Modules.창체영역.동아리 : areaName = "동아리활동"
                                Case DevExpress.WindowsMailClient.Win.Modules.창체영역.진로 : areaName = "진로활동"
                            End Select
                        End If
                        If areaName <> "" Then
                            Try : sv.Cells(r, 5).Value = areaName : Catch : End Try
                        End If
                        Try : sv.Cells(r, 10).Value = relArea1 : Catch : End Try
                        Try : sv.Cells(r, 11).Value = relArea2 : Catch : End Try
                        Try : sv.Cells(r, 12).Value = relArea3 : Catch : End Try
                    Else
                        ' 교과: 단원=행사명, 차시=period/period, 학습내용=내용
                        Try : sv.Cells(r, 20).Value = Nothing : Catch : End Try
                        ' This literal "행사" marker is the value RunEventSafeCheck counts in the
                        ' JSON.
                        Try : sv.Cells(r, 22).Value = "행사" : Catch : End Try
                        Try : sv.Cells(r, 24).Value = eventName : Catch : End Try   ' 단원
                        Try : sv.Cells(r, 27).Value = periodNum & "/" & periodNum : Catch : End Try ' 차시
                        ' 통합 과목에서는 행사 행에 적용 과목 표시 (열 29)
                        If currentSubject = "통" Then
                            Try
                                Dim subjDisplay As String = ""
                                ' Only the five listed subject codes produce a display value; any
                                ' other code leaves column 29 as it is.
                                Select Case SubjectCatalog.NameToCode(subjectName)
                                    Case "바" : subjDisplay = "바생"
                                    Case "슬" : subjDisplay = "슬생"
                                    Case "즐" : subjDisplay = "즐생"
                                    Case "국" : subjDisplay = "국어"
                                    Case "수" : subjDisplay = "수학"
                                End Select
                                If subjDisplay <> "" Then
                                    ' Column 29 is written only when the sheet is wide enough for
                                    ' it.
                                    If 29 < sv.ColumnCount Then sv.Cells(r, 29).Value = subjDisplay
                                End If
                            Catch : End Try
                        End If
                        Try : sv.Cells(r, 31).Value = contentText : Catch : End Try       ' 학습내용
                        Try : sv.Cells(r, 34).Value = lessonPlanText : Catch : End Try    ' 학습활동
                        Try : sv.Cells(r, 36).Value = pageText : Catch : End Try          ' 쪽수
                        Try : sv.Cells(r, 38).Value = preparationText : Catch : End Try   ' 준비물
                        Try : sv.Cells(r, 41).Value = relArea1 : Catch : End Try          ' 관련영역1
                        Try : sv.Cells(r, 42).Value = relArea2 : Catch : End Try          ' 관련영역2
                        Try : sv.Cells(r, 43).Value = relArea3 : Catch : End Try          ' 관련영역3
                        Try : sv.Cells(r, 45).Value = assessmentPlanText : Catch : End Try ' 평가계획
                        Try : sv.Cells(r, 46).Value = remarkText : Catch : End Try        ' 비고
                        ' The row tag encodes the match as "event|yyyy-MM-dd|period".
                        Try : sv.Rows(r).Tag = "event|" & formattedDate & "|" & periodNum : Catch : End Try

                        ' 행사 행은 행사 색으로 칠하고, 편집 가능한 열만 남겨 잠금
                        Dim _unlock As New HashSet(Of Integer) From {
                            31, 34, 41, 42, 43, 45, 46}
                        ' Styling covers columns 0 through the smaller of the last column and 50.
                        Dim _evMax As Integer = Math.Min(sv.ColumnCount - 1, 50)
                        For _ec As Integer = 0 To _evMax
                            Try
                                sv.Cells(r, _ec).ForeColor = AppSettings.ClrEventFg
                                sv.Cells(r, _ec).BackColor = AppSettings.ClrEventBg
                                ' Every styled cell is locked except the seven columns in _unlock,
                                ' so only those stay editable on event rows.
                                sv.Cells(r, _ec).Locked = Not _unlock.Contains(_ec)
                            Catch : End Try
                        Next
                        ' In the subject layout the first matching event wins; the 창체 branch has
                        ' no exit, so each later match clears and rewrites the row and the last
                        ' match remains.
                        Exit For
                    End If
                Next
            Next
        Catch
        End Try
    End Sub

    ''' <summary>기억해 둔 행사 행들을 원본대로 되돌림</summary>
    Private Function 행사원본복원() As Integer
        ' Returns how many remembered rows were written back, or 0 when there is no sheet or no
        ' snapshot.
        If fpSpread.Sheets.Count = 0 OrElse _행사원본.Count = 0 Then Return 0
        Dim sv = fpSpread.ActiveSheet
        Dim n As Integer = 0
        For Each kv In _행사원본
            ' Snapshot rows past the current row count are skipped and are not counted.
            If kv.Key >= sv.RowCount Then Continue For
            For Each cell In kv.Value
                ' Entries stay in the dictionary after restoring, so the same snapshot can be
                ' restored again.
                Try : sv.Cells(kv.Key, cell.Key).Value = cell.Value : Catch : End Try
            Next
            n += 1
        Next
        Return n
    End Function

    ''' <summary>
    ''' Works like 행사원본복원, but reads its values from the _비교과원본 snapshot.
    ''' </summary>
    Private Function 비교과원본복원() As Integer
        If fpSpread.Sheets.Count = 0 OrElse _비교과원본.Count = 0 Then Return 0
        Dim sv = fpSpread.ActiveSheet
        Dim n As Integer = 0
        For Each kv In _비교과원본
            If kv.Key >= sv.RowCount Then Continue For
            For Each cell In kv.Value
                Try : sv.Cells(kv.Key, cell.Key).Value = cell.Value : Catch : End Try
            Next
            n += 1
        Next
        Return n
    End Function

    ''' <summary>행사 원본복원 안전성 검증
    ''' 1) 행사가 들어간 화면의 앞쪽 행을 SafeGet으로 기록하고
    ''' 2) 원본복원 후 JSON에 행사 흔적이 없는지 확인
    ''' 결과는 앱폴더 eventsafe.log 에만 기록.</summary>
    Private Sub RunEventSafeCheck()
        ' The log is built in memory and written to disk once, after all the checks.
        Dim log As New System.Text.StringBuilder()
        Try
            Dim sv As SheetView = fpSpread.ActiveSheet
            log.AppendLine("=== eventsafe === " & DateTime.Now.ToString("HH:mm:ss") & "  " _
                & thak & "학년 " & tban & "반 " & hakki & " [" & currentSubject & "]")
            log.AppendLine("행 수=" & sv.RowCount & " · 기억한 행사 줄 " & _행사원본.Count & "개 · 비교과 " & _비교과원본.Count & "개")

            ' 1) 앞쪽 행 기록 — SafeGet으로
            Dim mn As Integer = 0
            ' At most rows 1 to 8 are logged, fewer when the sheet is shorter.
            For r As Integer = 1 To Math.Min(8, sv.RowCount - 1)
                Dim hd As String = ""
                Try : hd = If(sv.RowHeader.Cells(r, 0).Value, "").ToString() : Catch : End Try
                ' In the logged line, 고정열's Item1 is labelled as the unit column and Item3 as the
                ' lesson column.
                Dim c = 고정열()
                log.AppendLine("  r" & r & " [" & hd & "] 단원=[" & SafeGet(sv, r, c.Item1) & "] 차시=[" & SafeGet(sv, r, c.Item3) & "]")
                mn += 1
            Next

            ' 2) 지금 화면 그대로 저장한 JSON의 '행사' 수
            Dim jsonQ As String = Me.CurriculumGridToJson()
            ' The quoted pattern matches only a JSON string whose whole value is "행사", such as the
            ' column 22 marker, and not longer text that contains the word.
            Dim qj As Integer = System.Text.RegularExpressions.Regex.Matches(jsonQ, """행사""").Count
            log.AppendLine("지금 화면 그대로 저장 → JSON 안 '행사' = " & qj & "곳")

            ' 3) 원본복원 후 JSON에 '행사' 흔적이 없나
            Dim rs As Integer = 행사원본복원()
            Dim jsonC As String = Me.CurriculumGridToJson()
            Dim qc As Integer = System.Text.RegularExpressions.Regex.Matches(jsonC, """행사""").Count
            ' PASS means no marker is left after the restore; any remaining marker is reported as
            ' FAIL.
            log.AppendLine("복원(" & rs & "줄) 후 저장 → JSON 안 '행사' = " & qc & "곳  → " & If(qc = 0, "PASS(담임 자료 안전)", "FAIL(차시 유실 위험)"))

            ' 복원한 행 확인
            For Each kv In _행사원본
                If kv.Key >= sv.RowCount Then Continue For
                Dim c = 고정열()
                log.AppendLine("  복원 확인 r" & kv.Key & " 단원=[" & SafeGet(sv, kv.Key, c.Item1) & "] 차시=[" & SafeGet(sv, kv.Key, c.Item3) & "]")
            Next

            ' 행사 행을 다시 채워 화면을 되돌림
            Try : FillEventRows() : Catch : End Try
        Catch ex As Exception
            ' An exception stops the remaining steps, including the refill, but the text is still
            ' written to the log file below.
            log.AppendLine("오류 — " & ex.ToString())
        End Try

        Try
            ' The file in the application base folder is overwritten on each run and written as
            ' UTF-8 with a byte-order mark; write failures are ignored.
            System.IO.File.WriteAllText(System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "eventsafe.log"), log.ToString(), New System.Text.UTF8Encoding(True))
        Catch : End Try
    End Sub

    ''' <summary>행의 [단원|차시|다음 고정열] 지문을 돌려준다.</summary>
    Private Function 줄지문(ByVal s As FarPoint.Win.Spread.SheetView, ByVal r As Integer) As String
        Dim c = 고정열()
        ' Builds a fingerprint such as "[unit|lesson|next]" from three fixed columns, each value
        ' trimmed.
        Return "[" & SafeGet(s, r, c.Item1).Trim() & "|" & SafeGet(s, r, c.Item3).Trim() & "|" & SafeGet(s, r, c.Item4).Trim() & "]"
    End Function
End Class

End Namespace
