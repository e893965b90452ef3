' Imports last school year's hour allocations, pulls a grade's shared copy, saves the sheet on
' close, recalculates one sheet row group, and turns the sheet into the DataTable shape that
' EasyEduDb.Save시수조정 stores. Import작년시수Core walks the grade pairs 1·2, 3·4 and 5·6. For each pair
' it tries a downloaded spreadsheet for either grade, then falls back to a single web load shared
' by all pairs, and saves both grades of the pair. OnLastYear and Import작년시수Headless both call it,
' one with dialogs and a toast, the other writing a log file. ExtractAdjustmentData and
' CalcSemesterFromAnnual read the form's ratio and school-day fields to split each annual figure
' into two semesters.
Imports System.Text
Imports System.Text.Json
Imports System.IO
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports DevExpress.XtraLayout
Imports DevExpress.XtraGrid
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraScheduler
Imports Microsoft.AspNetCore.SignalR.Client
Imports DevExpress.XtraRichEdit
Imports FarPoint.Win.Spread

Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.UI


Namespace Forms
    Partial Public Class SiganpyoAdjustForm
        Inherits EduXtraForm

        ''' <summary>
        ''' Returns True at the first row whose 기준시수, 증감시수 or 편성시수 is nonzero, and False for an
        ''' empty or all-zero table; the import uses this to reject an all-zero parse and move on.
        ''' </summary>
        Private Function HasAnyValue(dt As System.Data.DataTable) As Boolean
            For Each r As System.Data.DataRow In dt.Rows
                If Convert.ToInt32(r("기준시수")) <> 0 OrElse
                   Convert.ToInt32(r("증감시수")) <> 0 OrElse
                   Convert.ToInt32(r("편성시수")) <> 0 Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Builds the same eight-column table as ExtractAdjustmentData from a '^'-separated string,
        ''' with one row per subject in GetSubjectMap(grade); a null or empty string gives a table
        ''' with columns and no rows.
        ''' </summary>
        Private Function BuildLastYearRowsFromWebX1(x1 As String,
                                                      grade As Integer) As System.Data.DataTable
            Dim dt As New System.Data.DataTable()
            dt.Columns.Add("학기구분", GetType(String))
            dt.Columns.Add("교과명", GetType(String))
            dt.Columns.Add("기준시수", GetType(Integer))
            dt.Columns.Add("증감시수", GetType(Integer))
            dt.Columns.Add("편성시수", GetType(Integer))
            dt.Columns.Add("일학기시수", GetType(Integer))
            dt.Columns.Add("이학기시수", GetType(Integer))
            dt.Columns.Add("비례모드", GetType(String))

            If String.IsNullOrEmpty(x1) Then Return dt

            Dim arr = x1.Split("^"c)

            ' Each array holds one position per grade, indexed by grade - 1, so grade must be 1–6
            ' or the lookup throws; e.g. grade 3 reads 기준 at 15, 편성 at 16 and 증감 at 17.
            Dim 기준idx = New Integer() {4, 9, 15, 20, 26, 31}
            Dim 편성idx = New Integer() {5, 10, 16, 21, 27, 32}
            Dim 증감idx = New Integer() {6, 11, 17, 22, 28, 33}

            ' Passes the split array, the grade's position and the subject's map key to
            ' Read시수RowToArray for every value.
            Dim getVal As Func(Of Integer, Integer, Integer) =
                Function(idx, si)
                    Return Read시수RowToArray(arr, idx, si)
                End Function

            For Each pr As KeyValuePair(Of Integer, String) In GetSubjectMap(grade)
                Dim r = dt.NewRow()
                ' Odd grades are labelled 홀수학년 and even grades 짝수학년, matching the two halves
                ' ExtractAdjustmentData writes; this builder fills no semester split or ratio
                ' mode.
                r("학기구분") = If(grade Mod 2 = 1, "홀수학년", "짝수학년")
                r("교과명") = pr.Value
                r("기준시수") = getVal(기준idx(grade - 1), pr.Key)
                r("증감시수") = getVal(증감idx(grade - 1), pr.Key)
                r("편성시수") = getVal(편성idx(grade - 1), pr.Key)
                r("일학기시수") = 0
                r("이학기시수") = 0
                r("비례모드") = ""
                dt.Rows.Add(r)
            Next

            Return dt
        End Function

        ''' <summary>
        ''' A null log falls back to Debug.WriteLine, so OnLastYear can pass Nothing. Returns
        ''' Nothing when city or school is empty or no pair was saved; otherwise it returns a
        ''' summary of the per-source pair counts.
        ''' </summary>
        Public Function Import작년시수Core(log As Action(Of String)) As String
            If log Is Nothing Then
                log = Sub(msg As String) Debug.WriteLine(msg)
            End If

            ' Val reads the leading number of tyear, e.g. "2025" gives 2025 and lastYear 2024; a
            ' non-numeric tyear gives 0 and lastYear -1.
            Dim year As Integer = CInt(Val(tyear))
            Dim lastYear As Integer = year - 1
            Dim city As String = If(AppSettings.gCity, "").Trim()
            Dim school As String = If(AppSettings.gSchool, "").Replace("초등학교", "").Trim()

            log.Invoke("학교: " & city & " / " & school & "  (연도 " & year & " → 작년 " & lastYear & ")")

            If city = "" OrElse school = "" Then
                log.Invoke("[중단] 시도/학교명이 비어 있어 서버 경로를 만들 수 없습니다.")
                Return Nothing
            End If

            ' Any error creating the temp folder is ignored here; a later download or open failure
            ' is handled per candidate.
            Dim tempFolder As String = Path.Combine(basePath, "프로그램자료", "Temp")
            Try
                Directory.CreateDirectory(tempFolder)
            Catch
            End Try

            ' The three counters count grade pairs, and each pair lands in exactly one of them, so
            ' with three pairs they sum to 3.
            Dim fileServer As Integer = 0
            Dim webDb As Integer = 0
            Dim fail As Integer = 0
            ' The web result is fetched at most once per run and reused for every pair, because
            ' each grade reads its own positions from the same string.
            Dim sisuWeb As System.Tuple(Of String, String, String) = Nothing
            Dim sisuWebTried As Boolean = False

            ' g1 takes the values 1, 3 and 5, and g2 is the even grade after it.
            For g1 As Integer = 1 To 5 Step 2
                Dim g2 As Integer = g1 + 1
                log.Invoke("[" & g1 & "·" & g2 & "학년군]")

                Dim dtOdd As System.Data.DataTable = Nothing
                Dim dtEven As System.Data.DataTable = Nothing
                Dim gotFrom As String       ' "파일서버" / "웹DB"

                ' Tries the odd grade's file first, then the even grade's file. Either file is
                ' parsed for both grades of the pair, so the even file can stand in for a missing
                ' odd one, and the first file with any nonzero value wins.
                For Each cand In {g1, g2}
                    Dim tempFile As String = Path.Combine(tempFolder, "작년시수" & cand & "-" & lastYear & ".dat")

                    If Not DownloadLastYearFile(city, school, lastYear, cand, tempFile, log) Then
                        Continue For
                    End If

                    Try
                        Using fp As New FpSpread()
                            fp.Visible = False
                            fp.Open(tempFile)
                            ' Continue For inside the Using skips to the next candidate, and the
                            ' Using block disposes the spreadsheet first.
                            If fp.Sheets.Count = 0 Then
                                log.Invoke("  파싱 실패: 시트 없음 (" & tempFile & ")")
                                Continue For
                            End If

                            Dim sheet As FarPoint.Win.Spread.SheetView = fp.ActiveSheet
                            Dim tDtOdd As System.Data.DataTable =
                                BuildLastYearRows(sheet, g1, True)
                            Dim tDtEven As System.Data.DataTable =
                                BuildLastYearRows(sheet, g2, False)

                            ' The pair is accepted when either grade has data; the other grade is
                            ' then saved even if it is all zeros.
                            If HasAnyValue(tDtOdd) OrElse HasAnyValue(tDtEven) Then
                                dtOdd = tDtOdd
                                dtEven = tDtEven
                                log.Invoke("  파싱: " & cand & "학년 파일 → 홀수(" & g1 & "학년) " &
                                           tDtOdd.Rows.Count & "과목 / 짝수(" & g2 & "학년) " &
                                           tDtEven.Rows.Count & "과목")
                            Else
                                log.Invoke("  파싱: " & cand & "학년 파일이 비어 있음(전부 0) — 다음 후보")
                            End If
                        End Using
                    Catch ex As Exception
                        log.Invoke("  파싱 예외: " & ex.Message)
                    End Try

                    ' Stops after the first success so the second candidate cannot overwrite the
                    ' tables.
                    If dtOdd IsNot Nothing Then Exit For
                Next

                ' gotFrom starts as the file-server label and only changes when the web fallback
                ' supplies the tables; it is read only after dtOdd is known to be set.
                gotFrom = "파일서버"

                If dtOdd Is Nothing Then
                    If Not sisuWebTried Then
                        sisuWebTried = True
                        ' An exception leaves sisuWeb Nothing, and because sisuWebTried is already
                        ' True, later pairs do not retry.
                        Try
                            sisuWeb = EasyEduWebApi.Load시수FromWeb(CStr(lastYear))
                        Catch exW As Exception
                            log.Invoke("  웹 폴백 예외: " & exW.Message)
                        End Try
                        log.Invoke("  웹 폴백(TB_SISU " & lastYear & "): " & If(sisuWeb Is Nothing, "자료 없음", "자료 있음"))
                    End If

                    If sisuWeb IsNot Nothing Then
                        ' Only Item1 of the web tuple is used; each call picks its grade's
                        ' positions from it.
                        Dim wOdd = BuildLastYearRowsFromWebX1(sisuWeb.Item1, g1)
                        Dim wEven = BuildLastYearRowsFromWebX1(sisuWeb.Item1, g2)
                        If HasAnyValue(wOdd) OrElse HasAnyValue(wEven) Then
                            dtOdd = wOdd
                            dtEven = wEven
                            gotFrom = "웹DB"
                        End If
                    End If
                End If

                ' dtOdd and dtEven are always assigned together, so checking dtOdd alone is
                ' enough.
                If dtOdd Is Nothing Then
                    fail += 1
                    log.Invoke("  [실패] " & g1 & "·" & g2 & "학년 작년 자료를 어느 소스에서도 못 받음")
                    Continue For
                End If

                ' If the first save succeeds and the second throws, g1 stays stored while the
                ' whole pair is counted as failed.
                Try
                    EasyEduDb.Save시수조정(g1, CStr(lastYear), dtOdd)
                    EasyEduDb.Save시수조정(g2, CStr(lastYear), dtEven)

                    If gotFrom = "파일서버" Then
                        fileServer += 1
                    Else
                        webDb += 1
                    End If
                    log.Invoke("  저장: Save시수조정(" & g1 & ", " & lastYear & ") " & dtOdd.Rows.Count &
                               "건 / Save시수조정(" & g2 & ", " & lastYear & ") " & dtEven.Rows.Count &
                               "건  [출처: " & gotFrom & "]")
                Catch ex As Exception
                    fail += 1
                    log.Invoke("  저장 실패: " & ex.Message)
                End Try
            Next

            log.Invoke("[결과] 파일서버 " & fileServer & "쌍 / 웹DB " & webDb & "쌍 / 실패 " & fail & "쌍")

            ' A run with only failures also returns Nothing, and OnLastYear reports that as no
            ' data on the server.
            If fileServer + webDb = 0 Then Return Nothing

            Dim partsList As New List(Of String)
            If fileServer > 0 Then partsList.Add("파일서버 " & fileServer & "쌍")
            If webDb > 0 Then partsList.Add("웹DB " & webDb & "쌍")
            If fail > 0 Then partsList.Add("실패 " & fail & "쌍")
            Return String.Join(" · ", partsList)
        End Function


        ''' <summary>
        ''' Only works from the homeroom-teacher screen, as decided by AppSettings.Is담임. After a Yes
        ''' confirmation it overwrites the screen with the grade share and saves it at once.
        ''' </summary>
        Private Sub OnGradeShare(sender As Object, e As EventArgs) _
            Handles btnGradeShare.Click
            Try
                If Not AppSettings.Is담임() Then
                    EduMsg.Show("학년 공유본 받기는 담임 선생님 화면에서만 됩니다.",
                                "학년 공유본 받기", MessageBoxButtons.OK,
                                MessageBoxIcon.Information)
                    Return
                End If

                Dim grade As Integer = AppSettings.gHaknyun

                Dim res = EduMsg.Show(String.Format("학년부장이 올린 {0}학년 시수 공유본을 받아 이 화면을 덮어씁니다.",
                                  grade) &
                     vbCrLf & "지금 화면의 시수는 공유본으로 바뀌고 바로 저장됩니다. 계속할까요?",
                     "학년 공유본 받기", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If res <> DialogResult.Yes Then Return

                ' The cursor is restored in Finally even if the receive throws; the outer Catch
                ' shows the error.
                Cursor = Cursors.WaitCursor
                Dim n As Integer = 0
                Try
                    ' The share key is the year setting, "-G" and the grade number, e.g. grade 3
                    ' gives a key ending in "-G3".
                    n = ReceiveSisuFromWebSilent(AppSettings.gYear & "-G" & grade)
                Finally
                    Cursor = Cursors.Default
                End Try

                ' A count of zero or less is treated as no uploaded share.
                If n <= 0 Then
                    EduMsg.Show(String.Format("올라온 {0}학년 시수 공유본이 없습니다.", grade) &
                         vbCrLf & "학년부장 선생님이 자료관리 → 자료 올리기 → 학년자료에서 '시수배당'을 올리면 받을 수 있습니다.",
                         "학년 공유본 받기", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If

                ' Errors from the reload are ignored, so the toast still appears after a
                ' successful receive.
                Try
                    LoadAllGradeData(False)
                Catch
                End Try

                ShowToast(String.Format("{0}학년 시수 공유본을 받아 적용했습니다", grade), 1500)
            Catch ex As Exception
                EduMsg.Show("학년 공유본 받기 오류: " & ex.Message, "오류",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>
        ''' Skips the import when 전학년단추막힘 blocks it, then asks before importing. The import has no
        ''' Catch here, only a Finally that restores the cursor.
        ''' </summary>
        Private Sub OnLastYear(sender As Object, e As EventArgs) _
            Handles btnLastYear.Click
            If 전학년단추막힘("작년자료") Then Return

            Dim year As Integer = CInt(Val(tyear))
            Dim ans = EduMsg.Show((year - 1) & " 학년도(작년) 시수를 서버에서 불러올까요?",
                                  "작년시수 가져오기",
                                  MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If ans <> DialogResult.Yes Then Return

            Dim msg As String = Nothing
            Try
                Cursor = Cursors.WaitCursor
                msg = Import작년시수Core(Nothing)
            Finally
                Cursor = Cursors.Default
            End Try

            If msg Is Nothing Then
                EduMsg.Show((year - 1) & "학년도 작년 자료가 서버에 없습니다.", "안내",
                             MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                ' isLoading is held True only for the reload of the current grade and is reset in
                ' Finally, even if SelectGrade throws.
                Try
                    isLoading = True
                    SelectGrade(currentGrade, False)
                Finally
                    isLoading = False
                End Try
                ShowToast("작년(" & (year - 1) & ") 자료 받기 완료 — " & msg, 2500)
            End If
        End Sub

        ''' <summary>
        ''' Runs the import with no dialogs. Every log line and any exception text go into a
        ''' StringBuilder, which replaces lastsisu.log in the startup folder as UTF-8 on each run.
        ''' </summary>
        Public Sub Import작년시수Headless()
            Dim sb As New StringBuilder()
            sb.AppendLine("=== 작년자료 받기 (연도 " & tyear & " → 작년 " &
                          (CInt(Val(tyear)) - 1) & ") — " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " ===")

            Dim msg As String = Nothing
            Try
                msg = Import작년시수Core(Sub(s As String) sb.AppendLine(s))
            Catch ex As Exception
                sb.AppendLine("[예외] " & ex.ToString())
            End Try

            sb.AppendLine("=== 반환: " & If(msg, "(없음 — 작년 자료가 서버에 없습니다)") & " ===")
            File.WriteAllText(Path.Combine(Application.StartupPath, "lastsisu.log"),
                              sb.ToString(), Encoding.UTF8)
        End Sub

        ''' <summary>
        ''' Removes the change handler at the start of every closing attempt.
        ''' </summary>
        Private Sub OnFormClosing(sender As Object, e As FormClosingEventArgs) _
            Handles Me.FormClosing
            RemoveHandler EasyEduDb.시수조정Changed, AddressOf On시수조정Changed

            ' Yes saves through OnSave and closes, No closes without saving, and Cancel keeps the
            ' form open and skips the layout save below.
            If isDirty Then
                Dim answer As DialogResult = EduMsg.Show(currentGrade &
                    "학년 시간배당 시수조정이 변경되었습니다. 저장하시겠습니까?",
                    "확인", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If answer = DialogResult.Yes Then
                    OnSave(Nothing, Nothing)
                ElseIf answer = DialogResult.Cancel Then
                    e.Cancel = True
                    Return
                End If
            End If

            ' Writes the current spreadsheet to 시간배당조정.ss9 whichever answer was given; errors are
            ' swallowed so closing is never blocked.
            Try
                Dim folder As String = Path.Combine(AppSettings.GetBasePath(), "프로그램자료")
                If Not Directory.Exists(folder) Then Directory.CreateDirectory(folder)
                If currentFp IsNot Nothing Then
                    currentFp.Save(Path.Combine(folder, "시간배당조정.ss9"), False)
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Works on four sheet rows: NRow-2 holds the base, NRow-1 the sum, NRow the change and
        ''' NRow+1 the percent. Each column from startCol to endCol is normalized and recomputed,
        ''' and the totals go into sumCol.
        ''' </summary>
        Private Sub CalcSingleRow(fp As FpSpread, NRow As Integer,
                                  startCol As Integer, endCol As Integer, sumCol As Integer)
            If fp.Sheets.Count = 0 Then Return
            Dim sheet = fp.ActiveSheet

            Dim totalTotal As Integer = 0
            Dim totalCalcTotal As Integer = 0
            Dim totalTotalAnnual As Integer = 0

            For col = startCol To endCol
                Dim changeText As String = GetCellValue(sheet, NRow, col)
                ' A blank change becomes "0", and a nonzero change without a sign gets "+", so "3"
                ' is stored as "+3".
                If String.IsNullOrWhiteSpace(changeText) Then
                    SetCellValue(sheet, NRow, col, "0")
                    changeText = "0"
                End If
                If Val(changeText) <> 0 Then
                    If Not changeText.TrimStart().StartsWith("+") AndAlso Not changeText.TrimStart().StartsWith("-") Then
                        SetCellValue(sheet, NRow, col, "+" & changeText)
                        changeText = "+" & changeText
                    End If
                End If

                ' The last column's base is always forced to a dash, so it never adds to the
                ' annual total and is blanked unless its change is nonzero.
                If col = endCol Then SetCellValue(sheet, NRow - 2, col, "—")
                Dim baseText As String = GetCellValue(sheet, NRow - 2, col)

                ' The annual total counts every base that is not 없는칸, including columns that are
                ' dashed out below.
                If Not 없는칸(baseText) Then totalTotalAnnual += CInt(Val(baseText))

                ' A column with no usable base and a zero change gets a dash in all four rows.
                If (없는칸(baseText) OrElse baseText.Trim() = "" OrElse baseText.Trim() = "0") AndAlso Val(changeText) = 0 Then
                    SetCellValue(sheet, NRow - 2, col, "—")
                    SetCellValue(sheet, NRow - 1, col, "—")
                    SetCellValue(sheet, NRow, col, "—")
                    SetCellValue(sheet, NRow + 1, col, "—")
                    SetCellColor(sheet, NRow, col, Color.Black)
                Else
                    Dim sum As Integer = CInt(Val(baseText)) + CInt(Val(changeText))
                    ' A zero sum, e.g. base 10 with change -10, shows a dash instead of 0.
                    If sum = 0 Then
                        SetCellValue(sheet, NRow - 1, col, "—")
                    Else
                        SetCellValue(sheet, NRow - 1, col, CStr(sum))
                    End If

                    Dim ratio As Long = 0
                    ' The percent is rounded by adding or subtracting 0.5 before CLng. Base 34 and
                    ' change +3 give 8.82 + 0.5 = 9.32, so "9%". Change -10 gives -29.41 - 0.5, so
                    ' "-30%", shown in red because its size is over 20.
                    If Val(baseText) <> 0 AndAlso baseText <> "" AndAlso Not 없는칸(baseText) Then
                        If Val(changeText) > 0 Then
                            ratio = CLng(Val(changeText) / Val(baseText) * 100 + 0.5)
                        Else
                            ratio = CLng(Val(changeText) / Val(baseText) * 100 - 0.5)
                        End If
                    End If
                    ' Only percents above 99 become a dash; large negative percents are still
                    ' shown.
                    If ratio > 99 Then
                        SetCellValue(sheet, NRow + 1, col, "—")
                    Else
                        SetCellValue(sheet, NRow + 1, col, ratio & "%")
                    End If
                    SetCellColor(sheet, NRow + 1, col, If(Math.Abs(ratio) > 20, Color.Red, Color.Black))

                    ' Positive changes are red, negative ones blue, and zero black, in both the
                    ' per-column and the total cells.
                    If Val(changeText) > 0 Then
                        SetCellColor(sheet, NRow, col, Color.Red)
                    ElseIf Val(changeText) < 0 Then
                        SetCellColor(sheet, NRow, col, Color.Blue)
                    Else
                        SetCellColor(sheet, NRow, col, Color.Black)
                    End If

                    totalTotal += CInt(Val(changeText))
                    totalCalcTotal += sum
                End If
            Next

            ' The sum column gets the total of sums, the signed total change, the annual total and
            ' the overall percent, and 편성총계검산 receives the computed totals.
            SetCellValue(sheet, NRow - 1, sumCol, CStr(totalCalcTotal))
            편성총계검산(sheet, NRow - 1, sumCol, totalCalcTotal, totalTotalAnnual)
            SetCellValue(sheet, NRow, sumCol, If(totalTotal > 0, "+" & totalTotal, CStr(totalTotal)))
            SetCellValue(sheet, NRow - 2, sumCol, CStr(totalTotalAnnual))

            ' The overall percent uses the same rounding but never becomes a dash. A change of 10
            ' on an annual 200 gives 5 + 0.5 = 5.5, which CLng makes 6.
            Dim aStr As String = CStr(totalTotalAnnual)
            Dim ratioAll As Long = 0
            If Val(aStr) <> 0 Then
                If totalTotal > 0 Then
                    ratioAll = CLng(Val(totalTotal) / Val(aStr) * 100 + 0.5)
                Else
                    ratioAll = CLng(Val(totalTotal) / Val(aStr) * 100 - 0.5)
                End If
            End If
            SetCellValue(sheet, NRow + 1, sumCol, ratioAll & "%")

            If totalTotal > 0 Then
                SetCellColor(sheet, NRow, sumCol, Color.Red)
            ElseIf totalTotal < 0 Then
                SetCellColor(sheet, NRow, sumCol, Color.Blue)
            Else
                SetCellColor(sheet, NRow, sumCol, Color.Black)
            End If
        End Sub

        ''' <summary>
        ''' Keys are spreadsheet column numbers. Grades 1–2 use columns 6–12, grades 3–4 use 6–10
        ''' and 12–17 with 11 absent, and any higher grade uses 6–17; grades of 0 or below fall into
        ''' the first band.
        ''' </summary>
        Private Function GetSubjectMap(grade As Integer) As Dictionary(Of Integer, String)
            Dim map As New Dictionary(Of Integer, String)
            If grade <= 2 Then
                map.Add(6, "국어")
                map.Add(7, "수학")
                map.Add(8, "바른생활")
                map.Add(9, "슬기로운생활")
                map.Add(10, "즐거운생활")
                map.Add(11, "창의적체험활동")
                map.Add(12, "학교자율시간")
            ElseIf grade <= 4 Then
                map.Add(6, "국어")
                map.Add(7, "사회")
                map.Add(8, "도덕")
                map.Add(9, "수학")
                map.Add(10, "과학")
                map.Add(12, "체육")
                map.Add(13, "음악")
                map.Add(14, "미술")
                map.Add(15, "영어")
                map.Add(16, "창체")
                map.Add(17, "학교자율")
            Else
                map.Add(6, "국어")
                map.Add(7, "사회")
                map.Add(8, "도덕")
                map.Add(9, "수학")
                map.Add(10, "과학")
                map.Add(11, "실과")
                map.Add(12, "체육")
                map.Add(13, "음악")
                map.Add(14, "미술")
                map.Add(15, "영어")
                map.Add(16, "창체")
                map.Add(17, "학교자율")
            End If
            Return map
        End Function

        ''' <summary>
        ''' Reads the odd grade's base, 편성 and change from rows 4, 5 and 6, and the even grade's
        ''' from rows 9, 10 and 11, at each subject's column. Each subject gets a 홀수학년 row, then the
        ''' same subjects get a 짝수학년 row.
        ''' </summary>
        Private Function ExtractAdjustmentData(fp As FpSpread, grade As Integer) As System.Data.DataTable
            Dim dt As New System.Data.DataTable()
            dt.Columns.Add("학기구분", GetType(String))
            dt.Columns.Add("교과명", GetType(String))
            dt.Columns.Add("기준시수", GetType(Integer))
            dt.Columns.Add("증감시수", GetType(Integer))
            dt.Columns.Add("편성시수", GetType(Integer))
            dt.Columns.Add("일학기시수", GetType(Integer))
            dt.Columns.Add("이학기시수", GetType(Integer))
            dt.Columns.Add("비례모드", GetType(String))

            If fp.Sheets.Count = 0 Then Return dt
            Dim sheet As FarPoint.Win.Spread.SheetView = fp.ActiveSheet

            Dim map As Dictionary(Of Integer, String) = GetSubjectMap(grade)

            ' Each grade band gets its own pair of values (1/2, 3/4, 5/6), passed as gradeForCalc.
            ' So the special grade-1 branch of CalcSemesterFromAnnual applies only to the odd half
            ' of the 1–2 band.
            Dim sem1Col As Integer
            Dim sem2Col As Integer
            If grade <= 2 Then
                sem1Col = 1
                sem2Col = 2
            ElseIf grade <= 4 Then
                sem1Col = 3
                sem2Col = 4
            Else
                sem1Col = 5
                sem2Col = 6
            End If

            Dim isGrade1 As Boolean = (sem1Col = 1)
            Dim labelMap As Dictionary(Of String, Integer()) = Read화면학기배분()
            Dim storedMap As Dictionary(Of String, Integer()) = Load저장된학기배분()

            For Each kv As KeyValuePair(Of Integer, String) In map
                Dim col As Integer = kv.Key
                Dim 과목명 As String = kv.Value
                Dim row As System.Data.DataRow = dt.NewRow()
                row("학기구분") = "홀수학년"
                row("교과명") = 과목명
                row("기준시수") = CInt(Val(GetCellValue(sheet, 4, col)))
                row("증감시수") = CInt(Val(GetCellValue(sheet, 6, col)))
                Dim 편성 = CInt(Val(GetCellValue(sheet, 5, col)))
                row("편성시수") = 편성

                ' Only true for the odd half of the 1–2 band at column 6 or 11.
                ' CalcSemesterFromAnnual then removes 34 before splitting and adds it back to the
                ' first semester.
                Dim 이번채움 As Boolean = (isGrade1 AndAlso (col = 6 OrElse col = 11))
                Dim hak1 As Integer = 0
                Dim hak2 As Integer = 0
                ' The semester split is computed only when TryGet학기배분 finds no value in the screen
                ' or stored maps.
                If Not TryGet학기배분(labelMap, storedMap, sem1Col, 과목명, 편성, hak1, hak2) Then
                    Dim calc = CalcSemesterFromAnnual(편성, sem1Col, 이번채움)
                    hak1 = calc.Item1
                    hak2 = calc.Item2
                End If
                row("일학기시수") = hak1
                row("이학기시수") = hak2
                ' The form's current ratioMode is written into every row.
                row("비례모드") = ratioMode
                dt.Rows.Add(row)
            Next

            For Each kv As KeyValuePair(Of Integer, String) In map
                Dim col As Integer = kv.Key
                Dim 과목명 As String = kv.Value
                Dim row As System.Data.DataRow = dt.NewRow()
                row("학기구분") = "짝수학년"
                row("교과명") = 과목명
                row("기준시수") = CInt(Val(GetCellValue(sheet, 9, col)))
                row("증감시수") = CInt(Val(GetCellValue(sheet, 11, col)))
                Dim 편성 = CInt(Val(GetCellValue(sheet, 10, col)))
                row("편성시수") = 편성
                Dim hak1 As Integer = 0
                Dim hak2 As Integer = 0
                If Not TryGet학기배분(labelMap, storedMap, sem2Col, 과목명, 편성, hak1, hak2) Then
                    Dim calc = CalcSemesterFromAnnual(편성, sem2Col, False)
                    hak1 = calc.Item1
                    hak2 = calc.Item2
                End If
                row("일학기시수") = hak1
                row("이학기시수") = hak2
                row("비례모드") = ratioMode
                dt.Rows.Add(row)
            Next

            Return dt
        End Function

        ''' <summary>
        ''' Splits an annual count into two semesters. With ratioUseSchoolDays it splits by school
        ''' days, otherwise by ratio1 and ratio2. A zero annual, zero school days or a nonpositive
        ''' ratio sum returns (0, 0), without adding back the grade-1 amount.
        ''' </summary>
        Private Function CalcSemesterFromAnnual(annual As Integer,
                                                gradeForCalc As Integer,
                                                isGrade1Adj As Boolean) As System.Tuple(Of Integer, Integer)
            If annual = 0 Then Return System.Tuple.Create(0, 0)

            Dim gradeOneAdjust As Integer = 0
            If isGrade1Adj Then
                ' The 34 hours are removed before splitting and added back to s1 at the end.
                ' Annual values below 34 are clamped to 0 first, so 20 becomes (34, 0).
                gradeOneAdjust = 34
                annual -= gradeOneAdjust
                If annual < 0 Then annual = 0
            End If

            Dim s1 As Integer = 0
            Dim s2 As Integer = 0
            If ratioUseSchoolDays Then
                If totalSchoolDays <= 0 Then Return System.Tuple.Create(0, 0)
                If gradeForCalc = 1 Then
                    ' For gradeForCalc 1, the second semester is sized against 30/34 of
                    ' totalSchoolDays. Subtracting 0.5 before rounding away from zero floors a
                    ' positive value, and the first semester takes the remainder.
                    Dim halfYear2 As Double = totalSchoolDays * 30.0 / 34.0
                    Dim raw2 As Double = annual * (sem2SchoolDays / halfYear2)
                    s2 = CInt(Math.Round(raw2 - 0.5, MidpointRounding.AwayFromZero))
                    If s2 < 0 Then s2 = 0
                    s1 = annual - s2
                Else
                    Dim raw As Double = CDbl(annual) * CDbl(sem1SchoolDays) / totalSchoolDays
                    ' Adding 0.2 before rounding makes a fraction of 0.3 or more round up, e.g.
                    ' raw 50.3 gives 51. s1 is clamped to 0..annual, and s2 takes the rest.
                    s1 = CInt(Math.Round(raw + 0.2, MidpointRounding.AwayFromZero))
                    If s1 < 0 Then s1 = 0
                    If s1 > annual Then s1 = annual
                    s2 = annual - s1
                End If
            Else
                Dim ratioTotalSum As Integer
                ' gradeForCalc 1 divides ratio2 by a fixed 30 instead of ratio1 + ratio2. E.g.
                ' annual 136 with the adjustment becomes 102, and with ratio2 15 gives s2 = 51 and
                ' s1 = 51 + 34 = 85.
                If gradeForCalc = 1 Then
                    ratioTotalSum = 30
                Else
                    ratioTotalSum = ratio1 + ratio2
                End If
                If ratioTotalSum <= 0 Then Return System.Tuple.Create(0, 0)
                Dim rawY2 As Double = CDbl(annual) * CDbl(ratio2) / ratioTotalSum
                ' The -0.5 rounding floors a positive rawY2, so a fractional hour always goes to
                ' the first semester. E.g. annual 101 with ratio1 = ratio2 = 17 gives 50.5, so s2
                ' = 50 and s1 = 51.
                s2 = CInt(Math.Round(rawY2 - 0.5, MidpointRounding.AwayFromZero))
                If s2 < 0 Then s2 = 0
                s1 = annual - s2
            End If

            If isGrade1Adj Then
                s1 += gradeOneAdjust
            End If
            Return System.Tuple.Create(s1, s2)
        End Function

    End Class
End Namespace
