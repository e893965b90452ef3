Imports DevExpress.WindowsMailClient.Win.Data
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model

Namespace Forms
Partial Public Class HaksaForm
    Inherits EduXtraForm

    '═══════════════════════════════════════════════════
    ' 홈페이지 임시보관함 → 화면 채우기 (번호 6자리)
    '   - codeRaw: 입력한 번호. 공백을 빼고 대문자로 바꿔 비교한다.
    '   - silent: 메시지 없이 넘길 때 True.
    Private Sub WebDraft가져오기(codeRaw As String, silent As Boolean)
        ' Trim and ToUpper run first, then every inner space is removed, so " ab 12 cd" becomes
        ' "AB12CD" (length 6) and passes the length check; an empty result returns without any
        ' message, even when silent is False.
        Dim code As String = (If(codeRaw, "")).Trim().ToUpper().Replace(" ", "")
        If code = "" Then Return
        If code.Length <> 6 Then
            If Not silent Then DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("번호는 여섯 자리입니다.", "홈페이지에서 가져오기", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
            Return
        End If

        Dim json As String = ""
        Try
            Using wc As New System.Net.WebClient()
                wc.Encoding = System.Text.Encoding.UTF8
                ' The base address comes from ServerSettings key "HaksaDraftUrl", with a built-in
                ' default. The code is escaped before it is appended as a query value, and any
                ' network or HTTP failure lands in the Catch below and ends the import before the
                ' sheet is touched.
                json = wc.DownloadString(Services.ServerSettings.Value("HaksaDraftUrl", "http://school-portal.example/haksa_draft.php") & "?act=load&code=" & System.Uri.EscapeDataString(code))
            End Using
        Catch ex As System.Exception
            If Not silent Then DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("홈페이지에 닿지 못했습니다: " & ex.Message, "홈페이지에서 가져오기", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Return
        End Try

        Try
            Using doc = System.Text.Json.JsonDocument.Parse(json)
                Dim root = doc.RootElement
                Dim p = New System.Text.Json.JsonElement()
                ' The import proceeds only when "ok" exists and is JSON true. A missing "ok"
                ' counts as failure, and a non-boolean "ok" makes GetBoolean throw, which is
                ' reported by the outer Catch.
                Dim ok As Boolean = root.TryGetProperty("ok", p) AndAlso p.GetBoolean()
                If Not ok Then
                    Dim msg = "그런 번호가 없습니다. 30일이 지나면 지워집니다."
                    ' A server-supplied "msg" replaces the default text; otherwise the fixed
                    ' not-found message is shown.
                    If root.TryGetProperty("msg", p) Then msg = p.GetString()
                    If Not silent Then DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(msg, "홈페이지에서 가져오기", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
                    Return
                End If

                ' 학년도가 다르면 막는다 (조용한 모드도 동일)
                Dim y As String = ""
                If root.TryGetProperty("year", p) Then y = p.GetString()
                ' This check runs in silent mode too; it only suppresses the message. A missing
                ' "year" leaves y empty and is compared against tyear the same way.
                If y <> tyear Then
                    If Not silent Then DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("이 번호는 " & y & "학년도 일정입니다. 지금 화면은 " & tyear & "학년도라 가져올 수 없습니다.", "홈페이지에서 가져오기", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
                    Return
                End If

                ' 조용한 모드가 아니면 다시 한 번 묻는다 (실수로 화면이 바뀌지 않게)
                If Not silent Then
                    ' The confirmation comes after the year check and before any cell is written,
                    ' so answering No leaves both sheets unchanged.
                    If DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("번호 " & code & "(" & y & "학년도)의 일정을 화면에 불러옵니다." & Environment.NewLine &
                        "지금 화면의 날짜는 바뀝니다. 계속할까요?" & Environment.NewLine & Environment.NewLine &
                        "[저장]을 눌러야 우리 자료로 확정됩니다.",
                        "홈페이지에서 가져오기", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question) <> System.Windows.Forms.DialogResult.Yes Then Return
                End If

                ' 학사 본칸 날짜 (키 → 행번호)
                Dim dates = New System.Text.Json.JsonElement()
                ' Without a "dates" object the method ends here with no message, even after the
                ' user confirmed.
                If Not root.TryGetProperty("dates", dates) Then Return
                ' Values are haksaItems indexes, and the sheet row is index + 1 because row 0 is
                ' the header. Index 4 has no key, so that row is never overwritten by an import.
                Dim colMap = New System.Collections.Generic.Dictionary(Of String, Integer) From {
                    {"sieop", 0}, {"iphak", 1}, {"svac", 2}, {"sopen", 3}, {"sem2", 5},
                    {"wvac", 6}, {"wopen", 7}, {"jol", 8}, {"jong", 9}}
                Dim hSheet = fpHaksa.ActiveSheet
                For Each kv In colMap
                    Dim ds = ""
                    Dim dv = New System.Text.Json.JsonElement()
                    ' A missing key or a JSON null leaves ds empty, and the cell is then cleared
                    ' rather than kept. Each hyphen becomes a dot, giving the dotted form the grid
                    ' uses.
                    If dates.TryGetProperty(kv.Key, dv) Then ds = If(dv.GetString(), "")
                    Dim row = kv.Value + 1
                    hSheet.Cells(row, 2).Value = If(ds = "", "", ds.Replace("-", "."))
                    ' Called per row right after its date is written, before the next key is
                    ' processed.
                    UpdateDayOfWeek(row)
                Next
                ' 겨울방학/개학 날짜가 있는지 표시
                Dim wv As String = ""
                Dim dvv = New System.Text.Json.JsonElement()
                If dates.TryGetProperty("wvac", dvv) Then wv = If(dvv.GetString(), "")
                Dim wo As String = ""
                If dates.TryGetProperty("wopen", dvv) Then wo = If(dvv.GetString(), "")
                ' "wvac" is index 6 and "wopen" is index 7, so sheet rows 7 and 8 are their rows;
                ' column 0 of each receives True or False depending on whether the server sent a
                ' non-empty date.
                hSheet.Cells(7, 0).Value = (wv <> "")
                hSheet.Cells(8, 0).Value = (wo <> "")

                ' 재량휴업일 → 공휴일 칸 (이미 있는 날짜는 건너뛴다)
                Dim addCount As Integer = 0
                Dim jArr = New System.Text.Json.JsonElement()
                If root.TryGetProperty("jaedays", jArr) AndAlso jArr.ValueKind = System.Text.Json.JsonValueKind.Array Then
                    ' Existing holiday dates are normalised to the dotted form, so an incoming
                    ' date matches an existing row whether either side used hyphens or dots.
                    Dim jmh As New System.Collections.Generic.HashSet(Of String)
                    Dim gSheet = fpGonghyu.ActiveSheet
                    For r = 0 To gSheet.RowCount - 1
                        jmh.Add(SafeGet(gSheet, r, 1).Replace("-", "."))
                    Next
                    For Each jitem As System.Text.Json.JsonElement In jArr.EnumerateArray()
                        ' GetString throws on a non-string array element, which aborts the rest of
                        ' the import through the outer Catch; rows added before that point stay.
                        Dim jds As String = (If(jitem.GetString(), "")).Replace("-", ".")
                        If jds = "" OrElse jmh.Contains(jds) Then Continue For
                        AddGonghyuRow(jds, "학교장재량휴업일")
                        ' The new date joins the set, so a date repeated in the array is added
                        ' once. For ["x","x"] with no existing row, one row is added and addCount
                        ' ends at 1.
                        jmh.Add(jds)
                        addCount += 1
                    Next
                End If

                ' 요일 다시 계산
                RecalcAll()

                ' The count clause appears only when at least one discretionary holiday was added.
                ' The message reminds the user that nothing is stored until Save.
                Dim doneMsg As String = "번호 " & code & " 일정을 불러왔습니다" & If(addCount > 0, " (재량휴업일 " & addCount & "일 추가)", "") & "." & Environment.NewLine & "[저장]을 눌러야 확정됩니다."
                If silent Then
                    Try
                        ' In silent mode the result is appended to webdraft.log in the application
                        ' folder, prefixed with the time. Line breaks become spaces so each import
                        ' is one log line, and any write failure is ignored.
                        System.IO.File.AppendAllText(System.IO.Path.Combine(System.AppContext.BaseDirectory, "webdraft.log"), System.DateTime.Now.ToString("HH:mm:ss ") & doneMsg.Replace(Environment.NewLine, " ") & Environment.NewLine, New System.Text.UTF8Encoding(True))
                    Catch
                    End Try
                Else
                    DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(doneMsg, "홈페이지에서 가져오기", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                End If
            End Using
        Catch ex As System.Exception
            ' Catches JSON parse errors and wrong-kind access errors. In silent mode these end the
            ' import with no trace in the log.
            If Not silent Then DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("자료를 읽지 못했습니다: " & ex.Message, "홈페이지에서 가져오기", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Each of the two end rows (indexes 8 and 9) is compared with every index from 0 to 7. A date
    ''' later than both ends produces two lines. The caller treats "" as passing.
    ''' </summary>
    Private Function ValidateEndDatesBeforeSave() As String
        ' 종료일 관계 검증: 행 8, 9의 날짜보다 앞 항목(행 0~7)의 날짜가 늦으면 안 된다.
        ' 화면 값은 그대로 두고 경고만 띄운다. 사용자는 보이는 값을 고쳐서 다시 누르면 된다.
        ' 문제가 있으면 그 내용을, 아무 문제도 없으면 빈 문자열을 돌려준다.
        Dim hSheet = fpHaksa.ActiveSheet
        Dim semesterEndRows() As Integer = {8, 9}
        Dim allRows() As Integer = {0, 1, 2, 3, 4, 5, 6, 7}
        Dim problems As New List(Of String)
        For Each ei As Integer In semesterEndRows
            Dim endD As DateTime = GetCellDate(hSheet, ei + 1, 2)
            ' For a DateTime, Nothing is the default value, so a row whose GetCellDate result
            ' equals it is skipped on either side of the comparison.
            If endD = Nothing Then Continue For
            For Each ri As Integer In allRows
                Dim d As DateTime = GetCellDate(hSheet, ri + 1, 2)
                If d = Nothing Then Continue For
                If d > endD Then
                    ' haksaItems is indexed by item index, and the sheet row is that index + 1.
                    ' For example, if index 2 is later than index 8, the line names items 2 and 8
                    ' with their dates.
                    problems.Add(haksaItems(ri) & "(" & d.ToString("yyyy.MM.dd") & ")이 " &
                                 haksaItems(ei) & "(" & endD.ToString("yyyy.MM.dd") & ")보다 늦습니다.")
                End If
            Next
        Next
        If problems.Count = 0 Then Return ""
        Return String.Join(Environment.NewLine, problems) & Environment.NewLine & Environment.NewLine &
               "날짜를 확인해 주세요. 고칠 수 있게 화면 값은 그대로 두었습니다."
    End Function

    ''' <summary>
    ''' Runs in a fixed order: permission gate, date validation, SaveAll, history record, success
    ''' message. False is returned only when the gate, the validation or SaveAll fails; a failed
    ''' history record still returns True.
    ''' </summary>
    Private Function SaveWithNotify() As Boolean
        ' 교무연구실 사용자만 저장 가능
        If Not DevExpress.WindowsMailClient.Win.Services.ShareGuard.교무연구만("학사일정 저장") Then Return False
        ' 저장 전 종료일 관계 검증
        Dim problem As String = ValidateEndDatesBeforeSave()
        If problem <> "" Then
            DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(problem, "날짜 순서 오류", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
            Return False
        End If
        Try
            SaveAll()
        Catch ex As System.Exception
            Try
                ' WriteAllText overwrites save_error.log in basePath, so it holds only the latest
                ' failure. A failure to write it is ignored so the error message still appears.
                System.IO.File.WriteAllText(System.IO.Path.Combine(basePath, "save_error.log"),
                    System.DateTime.Now.ToString() & Environment.NewLine & ex.ToString())
            Catch
            End Try
            DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(
                "저장 중 오류가 발생했습니다. 변경사항이 저장되지 않았을 수 있습니다." &
                Environment.NewLine & Environment.NewLine & ex.Message,
                "저장 오류", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Return False
        End Try
        ' 저장이력 기록
        Try
            Dim note = "학사일정·공휴일"
            Try
                ' Holidays are read back from the database after the save, so the count reflects
                ' what was stored. If the read fails, the note is recorded without a count.
                Dim dt = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get공휴일(0)
                If dt IsNot Nothing Then note &= " (공휴일 " & dt.Rows.Count & "일)"
            Catch
            End Try
            DevExpress.WindowsMailClient.Win.Modules.저장이력.기록("", note)
        Catch
        End Try
        DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("저장되었습니다.",
            "학사일정", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
        Return True
    End Function

    ''' <summary>
    ''' The two database writes are not guarded, so an exception from either skips everything after
    ''' it and reaches SaveWithNotify. The later steps each swallow their own failures, so they
    ''' never undo or block a completed save.
    ''' </summary>
    Private Sub SaveAll()
        ' 학사일정 DB 저장
        SaveHaksaToDb()
        ' 공휴일 DB 저장
        SaveGonghyuToDb()
        ' 공휴일 목록만 양식(템플릿)으로 저장
        Try
            ' The current holiday sheet replaces the "공휴일폼" template on every save.
            DevExpress.WindowsMailClient.Win.Utils.SpreadTemplateHelper.SaveTemplate(fpGonghyu, "공휴일폼", Nothing)
        Catch
        End Try
        ' 홈페이지 예시탭 전달 (타 학교 참고용, 실패해도 무방)
        UploadSampleToWeb()
        ' 다른 화면에 알림
        Try
            ' Raised only after both database writes have returned.
            DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Raise학사공휴Changed()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The rows are read here on the calling thread, and only context.UploadSamples runs through
    ''' Task.Run. Its outcome is not awaited, so SaveAll continues at once.
    ''' </summary>
    Private Sub UploadSampleToWeb()
        ' 행사명/날짜/요일 → 홈페이지 예시탭 표 (타 학교 참고용). 실패해도 무방.
        Dim context As New SampleUploadContext(Nothing)
        context.OwnerForm = Me
        context._scheduleRows = New List(Of Dictionary(Of String, String))
        context._holidayRows = New List(Of Dictionary(Of String, String))
        context._scheduleCategory = ""
        Try
            Dim hSheet = fpHaksa.ActiveSheet
            ' Uses the same ten items and the same columns as SaveHaksaToDb: date from column 2
            ' and day from column 1 of sheet row r + 1.
            For r As Integer = 0 To 9
                Dim row As New Dictionary(Of String, String)
                row("항목명") = haksaItems(r)
                row("날짜") = SafeGet(hSheet, r + 1, 2)
                row("요일") = SafeGet(hSheet, r + 1, 1)
                context._scheduleRows.Add(row)
            Next
            ' 공휴일(재량휴업일 포함): 날짜, 요일, 휴일명
            Dim gSheet = fpGonghyu.ActiveSheet
            For gr As Integer = 0 To gSheet.RowCount - 1
                Dim ds As String = SafeGet(gSheet, gr, 1)
                Dim hn As String = SafeGet(gSheet, gr, 3)
                ' Holiday rows with no date or no name are left out of the upload, though
                ' SaveGonghyuToDb stores them.
                If ds = "" OrElse hn = "" Then Continue For
                Dim hr As New Dictionary(Of String, String)
                hr("날짜") = ds
                hr("요일") = SafeGet(gSheet, gr, 2)
                hr("휴일명") = hn
                hr("비고") = ""
                context._holidayRows.Add(hr)
            Next
            ' 수업일수정보 계산
            Try
                context._scheduleCategory = Build수업일수정보()
            Catch
                ' A failure computing the summary leaves the category empty, and the schedule and
                ' holiday rows are still uploaded.
                context._scheduleCategory = ""
            End Try
        Catch
            ' Any failure while reading the sheets abandons the upload before a task is started.
            Return
        End Try
        context._uploadKey = tyear
        Task.Run(New Action(AddressOf context.UploadSamples))
    End Sub

    Private Sub ShowSampleUploadResult(scheduleResult As String, holidayResult As String)
        Try
            ' The label is changed only when at least one of the two results is not exactly "OK".
            If scheduleResult = "OK" AndAlso holidayResult = "OK" Then Return
            lblLastSaver.Text = "저장했습니다 (공유만 실패)  "
            lblLastSaver.ForeColor = Color.FromArgb(200, 60, 60)
        Catch
        End Try
    End Sub

    Private Sub SaveSs9()
        ' The flag is set only after SaveTemplate succeeds, so a failed attempt is retried on the
        ' next call and a successful one is never repeated.
        If ss9Saved Then Return
        Try
            DevExpress.WindowsMailClient.Win.Utils.SpreadTemplateHelper.SaveTemplate(fpGonghyu, "공휴일목록", Nothing)
            ss9Saved = True
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Every row is saved with grade 0 and the year from tyear: ten item rows, then one summary
    ''' row.
    ''' </summary>
    Private Sub SaveHaksaToDb()
        Dim dt As New DataTable()
        dt.Columns.Add("학년", GetType(Integer))
        dt.Columns.Add("연도", GetType(String))
        dt.Columns.Add("학기", GetType(String))
        dt.Columns.Add("항목명", GetType(String))
        dt.Columns.Add("날짜", GetType(String))
        dt.Columns.Add("요일", GetType(String))
        dt.Columns.Add("비고", GetType(String))

        Dim hSheet = fpHaksa.ActiveSheet
        For r As Integer = 0 To 9
            Dim row = dt.NewRow()
            row("학년") = 0
            row("연도") = tyear
            row("학기") = ""
            row("항목명") = haksaItems(r)
            row("날짜") = SafeGet(hSheet, r + 1, 2)
            row("요일") = SafeGet(hSheet, r + 1, 1)
            row("비고") = ""
            dt.Rows.Add(row)
        Next

        ' 수업일수정보 행: DB에 '항목명=수업일수정보'로 저장한다.
        Try
            ' The summary row is built in its own Try, so if Build수업일수정보 throws, the row is
            ' dropped and the ten item rows are still saved.
            Dim jjRow = dt.NewRow()
            jjRow("학년") = 0
            jjRow("연도") = tyear
            jjRow("학기") = ""
            jjRow("항목명") = "수업일수정보"
            jjRow("날짜") = ""
            jjRow("요일") = ""
            jjRow("비고") = Build수업일수정보()
            dt.Rows.Add(jjRow)
        Catch
        End Try

        ' Not guarded here, so a database error propagates through SaveAll to SaveWithNotify.
        EasyEduDb.Save학사일정(0, dt)
    End Sub

    Private Sub SaveGonghyuToDb()
        Dim dt As New DataTable()
        dt.Columns.Add("학년", GetType(Integer))
        dt.Columns.Add("날짜", GetType(String))
        dt.Columns.Add("요일", GetType(String))
        dt.Columns.Add("휴일명", GetType(String))
        dt.Columns.Add("비고", GetType(String))

        Dim gSheet = fpGonghyu.ActiveSheet
        ' Every sheet row is copied, including blank ones, and column 0 (No) is not stored. Data
        ' row r maps directly to sheet row r because the header lives in the column header.
        For r As Integer = 0 To gSheet.RowCount - 1
            Dim row = dt.NewRow()
            row("학년") = 0
            row("날짜") = SafeGet(gSheet, r, 1)
            row("요일") = SafeGet(gSheet, r, 2)
            row("휴일명") = SafeGet(gSheet, r, 3)
            row("비고") = ""
            dt.Rows.Add(row)
        Next
        EasyEduDb.Save공휴일(0, dt)
    End Sub

    Private Sub LoadSpreadTemplates()
        ' 첫 화면을 만들어 보여 준다.

        ' ① 학사일정 — 코드 고정 형태로 첫 화면을 만든다.
        Try
            ' The schedule sheet is always rebuilt from code. SetupHaksaRowStyles must run after
            ' SetupHaksaSheet because it styles the sheet that call adds.
            SetupHaksaSheet()
            SetupHaksaRowStyles()
        Catch
        End Try

        ' ② 공휴일목록 — 사용자가 저장해 둔 모양이 있으면 그것을 쓴다.
        Try
            ' Returns False when no saved layout is available. That result, or any exception,
            ' falls back to the code-built sheet.
            Dim loaded = DevExpress.WindowsMailClient.Win.Utils.SpreadTemplateHelper.LoadTemplate(fpGonghyu, "공휴일목록", Nothing)
            If loaded Then
                ' After a successful load, the loaded sheet seeds the "공휴일폼" template only when
                ' none exists yet.
                If Not DevExpress.WindowsMailClient.Win.Utils.SpreadTemplateHelper.TemplateExists("공휴일폼", Nothing) _
                        Then DevExpress.WindowsMailClient.Win.Utils.SpreadTemplateHelper.SaveTemplate(fpGonghyu, "공휴일폼", Nothing)
            Else
                ' 템플릿 없음 → 코드 폴백
                SetupGonghyuSheet()
                ' SetupGonghyuHeaderStyles runs after SetupGonghyuSheet and sets the header font
                ' to 8.5, replacing the 11 set there.
                SetupGonghyuHeaderStyles()
            End If
        Catch
            SetupGonghyuSheet()
            SetupGonghyuHeaderStyles()
        End Try

        ' ③ 캘린더 시트 생성
        SetupCalendarSheets()
    End Sub

    Private Sub SetupHaksaSheet()
        ' 코드 고정 형태: 헤더행(행0) + 학사 항목 10칸(행1~10)
        '  열: 행사명 / 요일 / 날짜(입력)
        Try
            ' A new sheet replaces every sheet in fpHaksa (Clear then Add), so earlier content is
            ' discarded.
            Dim sheet As New SheetView()
            sheet.RowCount = 11
            sheet.ColumnCount = 3

            ' 머리글 숨기기 및 화면 설정
            sheet.RowHeader.Visible = False
            sheet.ColumnHeader.Visible = False
            sheet.GrayAreaBackColor = Color.White
            sheet.OperationMode = OperationMode.Normal
            fpHaksa.HorizontalScrollBarPolicy = ScrollBarPolicy.Never
            fpHaksa.VerticalScrollBarPolicy = ScrollBarPolicy.Never
            fpHaksa.TabStripPolicy = TabStripPolicy.Always
            fpHaksa.AllowColumnMove = False
            fpHaksa.AllowDragDrop = False

            ' 선택 색상
            sheet.SelectionPolicy = SelectionPolicy.Single
            sheet.SelectionBackColor = Color.FromArgb(200, 220, 240)
            sheet.SelectionForeColor = Color.Black

            ' 첫 행(헤더) 고정
            sheet.FrozenRowCount = 1

            ' 헤더행 - 파란색 배경, 비입력
            sheet.Rows(0).Height = 36
            Dim headers() As String = {"행 사 명", "요일", "날   짜"}
            Dim headerCellType As New FarPoint.Win.Spread.CellType.TextCellType()
            For c As Integer = 0 To 2
                sheet.Cells(0, c).CellType = headerCellType
                sheet.Cells(0, c).Value = headers(c)
                sheet.Cells(0, c).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
                sheet.Cells(0, c).ForeColor = Color.White
                sheet.Cells(0, c).BackColor = Color.FromArgb(47, 111, 180)
                sheet.Cells(0, c).HorizontalAlignment = CellHorizontalAlignment.Center
                sheet.Cells(0, c).VerticalAlignment = CellVerticalAlignment.Center
                sheet.Cells(0, c).Locked = True
                sheet.Cells(0, c).Border = New FarPoint.Win.LineBorder(Color.FromArgb(80, 160, 215), 1)
            Next

            ' 입력 가능 셀: 모든 데이터 행(문자열 셀타입 설정 없음)
            For r As Integer = 1 To 10
                For c As Integer = 0 To 2
                    ' All three columns of the data rows start unlocked. SetupHaksaRowStyles later
                    ' locks columns 0 and 1, leaving only the date column editable.
                    sheet.Cells(r, c).Locked = False
                Next
            Next

            ' Protect makes the Locked flags take effect, so the header row cannot be edited.
            sheet.Protect = True

            ' 기본 폰트
            sheet.DefaultStyle.Font = New Font("맑은 고딕", 10)
            sheet.DefaultStyle.HorizontalAlignment = CellHorizontalAlignment.Center
            sheet.DefaultStyle.VerticalAlignment = CellVerticalAlignment.Center

            fpHaksa.Sheets.Clear()
            fpHaksa.Sheets.Add(sheet)
            AutoFitHaksaColumns()
        Catch
        End Try
    End Sub

    Private Sub AutoFitHaksaColumns()
        ' 학사일정 열 너비를 화면 폭에 맞춘다
        Try
            If fpHaksa.Sheets.Count = 0 Then Return
            Dim sheet = fpHaksa.ActiveSheet
            If sheet.ColumnCount < 3 Then Return
            ' Widths are 40, 15 and 45 percent of the control width minus 10. A control 510 wide
            ' gives columns of 200, 75 and 225.
            Dim w = fpHaksa.Width - 10
            sheet.Columns(0).Width = CInt(w * 0.40)   ' 행사명
            sheet.Columns(1).Width = CInt(w * 0.15)   ' 요일
            sheet.Columns(2).Width = CInt(w * 0.45)   ' 날짜
        Catch
        End Try
    End Sub

    Private Sub SetupGonghyuSheet()
        ' 코드 고정 형태: 0행 + 머리글4칸(No/날짜/요일/휴일명).
        '   제목행은 넣지 않는다.
        Try
            Dim sheet As New SheetView()
            ' The sheet starts with no data rows. Headers sit in the column header, not in row 0,
            ' so data row indexes start at 0.
            sheet.RowCount = 0
            sheet.ColumnCount = 4

            sheet.RowHeader.Visible = False
            sheet.GrayAreaBackColor = Color.White
            sheet.OperationMode = OperationMode.Normal
            sheet.DefaultStyle.Font = New Font("맑은 고딕", 11.5F)

            ' 칼럼 해더 행높이 설정
            sheet.ColumnHeader.RowCount = 1
            sheet.ColumnHeader.Rows(0).Height = 32
            Dim gHeaders() As String = {"No", "날짜", "요일", "휴일명"}
            For c As Integer = 0 To 3
                sheet.ColumnHeader.Cells(0, c).Value = gHeaders(c)
                sheet.ColumnHeader.Cells(0, c).BackColor = Color.FromArgb(47, 111, 180)
                sheet.ColumnHeader.Cells(0, c).ForeColor = Color.White
                sheet.ColumnHeader.Cells(0, c).Font = New Font("맑은 고딕", 11, FontStyle.Bold)
                sheet.ColumnHeader.Cells(0, c).HorizontalAlignment = CellHorizontalAlignment.Center
            Next

            fpGonghyu.Sheets.Clear()
            fpGonghyu.Sheets.Add(sheet)
            AutoFitGonghyuColumns()
        Catch
        End Try
    End Sub

    Private Sub AutoFitGonghyuColumns()
        ' 공휴일시트 열너비 자동 설정 (필요 시 호출)
        Try
            If fpGonghyu.Sheets.Count = 0 Then Return
            Dim sheet = fpGonghyu.ActiveSheet
            If sheet.ColumnCount < 4 Then Return

            ' Widths are 6, 30, 14 and 50 percent of the width minus 20. A control 520 wide gives
            ' 30, 150, 70 and 250.
            Dim w = fpGonghyu.Width - 20
            sheet.Columns(0).Width = CInt(w * 0.06) ' No
            sheet.Columns(1).Width = CInt(w * 0.30) ' 날짜
            sheet.Columns(2).Width = CInt(w * 0.14) ' 요일
            sheet.Columns(3).Width = CInt(w * 0.50) ' 휴일명

            '행높이 넓히기
            sheet.DefaultStyle.VerticalAlignment = CellVerticalAlignment.Center

            ' Only rows that exist now get height 30; rows added after this call are not covered
            ' by it.
            For r As Integer = 0 To sheet.RowCount - 1
                sheet.Rows(r).Height = 30
            Next
        Catch
        End Try
    End Sub

    Private Sub SetupHaksaRowStyles()
        ' 학사일정 행 배경색 + 폰트 스타일
        Try
            If fpHaksa.Sheets.Count = 0 Then Return
            Dim sheet = fpHaksa.ActiveSheet

            ' 행 높이 고정
            Dim availH = Math.Max(fpHaksa.Height - 44, 300)
            Dim haksaRowH = Math.Max(availH \ 11, 28)

            ' 학사 행 스타일
            For r As Integer = 1 To Math.Min(10, sheet.RowCount - 1)
                sheet.Rows(r).Height = haksaRowH
                Dim rowColor = If((r - 1) Mod 2 = 0,
                                  Color.White,
                                  Color.FromArgb(240, 246, 252))
                For c As Integer = 0 To Math.Min(2, sheet.ColumnCount - 1)
                    sheet.Cells(r, c).BackColor = rowColor
                Next
                ' 행사명 (열0)
                sheet.Cells(r, 0).Font = New Font("맑은 고딕", 11, FontStyle.Bold)
                sheet.Cells(r, 0).HorizontalAlignment = CellHorizontalAlignment.Right
                ' Column 0 holds the item names and column 1 the day, so locking both leaves only
                ' the date in column 2 editable under Protect.
                sheet.Cells(r, 0).Locked = True
                ' 요일 (열1) - 비입력
                sheet.Cells(r, 1).Font = New Font("맑은 고딕", 11, FontStyle.Bold)
                sheet.Cells(r, 1).HorizontalAlignment = CellHorizontalAlignment.Center
                sheet.Cells(r, 1).Locked = True
                ' 날짜 (열2)
                sheet.Cells(r, 2).Font = New Font("맑은 고딕", 11)
                sheet.Cells(r, 2).HorizontalAlignment = CellHorizontalAlignment.Center
            Next

        Catch
        End Try
    End Sub

    Private Sub SetupGonghyuHeaderStyles()
        ' 공휴일 헤더 스타일
        Try
            If fpGonghyu.Sheets.Count = 0 Then Return
            Dim sheet = fpGonghyu.ActiveSheet
            ' Covers at most the first four header columns, and fewer when the header has fewer
            ' columns.
            For col As Integer = 0 To Math.Min(3, sheet.ColumnHeader.Columns.Count - 1)
                sheet.ColumnHeader.Cells(0, col).BackColor = Color.FromArgb(47, 111, 180)
                sheet.ColumnHeader.Cells(0, col).ForeColor = Color.White
                sheet.ColumnHeader.Cells(0, col).Font = New Font("맑은 고딕", 8.5F, FontStyle.Bold)
                sheet.ColumnHeader.Cells(0, col).HorizontalAlignment = CellHorizontalAlignment.Center
            Next
        Catch
        End Try
    End Sub

End Class
End Namespace
