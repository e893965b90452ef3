' Fills HWP templates with timetable and allocation data and saves each result as an .hwp file,
' with a best-effort PDF copy. Every public Export method passes a template name, a title and a
' fill lambda to RunExport. RunExport shows a wait form, creates the automation object through
' InitHwp, opens the template, runs the lambda, then saves. Afterwards it either quits HWP or
' hands the object to a viewer form. The lambdas write through SafePut and the table-editing
' helpers, which all rely on the shared hwp field that RunExport sets. LoadPlanMap supplies
' per-teacher timetable cells, trying the API client first and a direct database query second.
Imports HwpObjectLib
Imports Connector3
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Modules.Tuk

    ''' <summary>
    ''' 특별실/전담 HWP 내보내기
    ''' </summary>
    Public Class TukHwpExporter

        ''' <summary>
        ''' basePath roots both the template folder and the output folder; tyear and schoolFull are
        ''' written into heading fields of the templates.
        ''' </summary>
        Private ReadOnly basePath, tyear, schoolFull As String
        ''' <summary>
        ''' Shared by RunExport and every fill helper; each RunExport path that gets past InitHwp
        ''' ends by setting it back to Nothing, after quitting HWP or passing it to the viewer.
        ''' </summary>
        Private hwp As IHwpObject
        ''' <summary>
        ''' When True, RunExport quits HWP right after saving and returns the path without showing
        ''' anything; when False, the saved file is opened in HwpViewerForm.
        ''' </summary>
        Public Property AutoTestMode As Boolean = False ' True=생성 후 닫기 / False=열어보기

        ''' <summary>
        ''' Index 0 to 4 turns a plan day number into the weekday fragment of a template field name;
        ''' callers skip days outside that range.
        ''' </summary>
        Private ReadOnly dayNames() As String = {"월", "화", "수", "목", "금"}

        Public Sub New(basePath As String, tyear As String, schoolFull As String)
            Me.basePath = basePath : Me.tyear = tyear : Me.schoolFull = schoolFull
        End Sub

        ' HWP 초기화
        Private Function InitHwp() As Boolean
            ' Late-bound creation by ProgID; if it throws, the wait form RunExport already opened
            ' is closed and the error shown, and False makes RunExport return an empty path.
            Try
                hwp = CreateObject("HWPFrame.HwpObject")
            Catch ex As Exception
                Try
                    ' Kept in its own Try so a failure to close the wait form cannot stop the
                    ' message below from appearing.
                    DevExpress.XtraSplashScreen.SplashScreenManager.CloseDefaultWaitForm()
                Catch
                End Try
                EduMsg.Show("한글(HWP) 프로그램을 찾을 수 없습니다." & vbCrLf & ex.Message, "특별실/전담 한글변환",
                           MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
            Try
                ' Module registration and the message-box mode are each best-effort; a failure in
                ' either is ignored and the export carries on.
                hwp.RegisterModule("FilePathCheckDLL", "FilePathCheckerModuleExample")
            Catch
            End Try
            Try
                hwp.SetMessageBoxMode(&H10)
            Catch
            End Try
            Return True
        End Function

        ' 대기창 표시 → hwp 열기 → Fill action 호출 → Save
        ' fill: 열린 양식에 PutFieldText 수행
        Private Function RunExport(templateName As String, docTitle As String, fill As Action) As String
            ' Returns an empty path with no message when the setting does not allow HWP output.
            If Not AppSettings.한글출력허용() Then Return ""

            ' Templates are read from basePath\프로그램자료; the file check comes before the wait form,
            ' so a missing template only produces a warning naming the full path.
            Dim srcFile As String = IO.Path.Combine(basePath, "프로그램자료", templateName)
            If Not IO.File.Exists(srcFile) Then
                EduMsg.Show("HWP 템플릿 파일을 찾을 수 없습니다." & vbCrLf & srcFile, "특별실/전담 한글변환",
                           MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return ""
            End If

            ' Any exception from opening, filling or saving lands in the outer Catch, which closes
            ' the wait form, reports, quits HWP and returns an empty path.
            Try
                DevExpress.XtraSplashScreen.SplashScreenManager.ShowDefaultWaitForm(
                    "한글 변환 중...", $"{docTitle}을(를) 변환하고 있습니다.")

                ' InitHwp shows its own error, so nothing more is reported here.
                If Not InitHwp() Then Return ""

                ' A False result from Open is handled apart from exceptions: close the wait form,
                ' report, quit and clear hwp before returning an empty path.
                If Not hwp.Open(srcFile, "", "versionwarning:false") Then
                    Try
                        DevExpress.XtraSplashScreen.SplashScreenManager.CloseDefaultWaitForm()
                    Catch
                    End Try
                    EduMsg.Show("HWP 템플릿 열기 실패: " & srcFile, "특별실/전담 한글변환",
                               MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Try
                        hwp.Quit()
                    Catch
                    End Try
                    hwp = Nothing
                    Return ""
                End If

                Try
                    ' The window is hidden while fields are filled; a failure here is ignored.
                    hwp.XHwpWindows.Item(0).Visible = False
                Catch
                End Try

                ' === 실제 양식 입력 (호출자 실행) ===
                fill.Invoke()

                ' === 저장 ===
                Dim outDir As String = IO.Path.Combine(basePath, "한글출력자료")
                ' The output folder under basePath is created on first use.
                If Not IO.Directory.Exists(outDir) Then IO.Directory.CreateDirectory(outDir)

                ' The title plus a timestamp to the second in the pattern yyyy-MM-dd-HHmmss gives
                ' the file name, so repeated exports of one title get separate files unless made
                ' within the same second.
                Dim outFile As String = IO.Path.Combine(outDir,
                    String.Format("{0}({1}).hwp", docTitle, DateTime.Now.ToString("yyyy-MM-dd-HHmmss")))
                ' A failed HWP save goes to the outer Catch; the PDF copy is best-effort and its
                ' failure is ignored.
                hwp.SaveAs(outFile, "HWP", "")
                Try
                    hwp.SaveAs(outFile.Replace(".hwp", ".pdf"), "PDF", "")
                Catch
                End Try

                Try
                    DevExpress.XtraSplashScreen.SplashScreenManager.CloseDefaultWaitForm()
                Catch
                End Try

                ' Test path: nothing is shown and HWP is quit before the path is returned.
                If AutoTestMode Then
                    Try
                        hwp.Quit()
                    Catch
                    End Try
                    hwp = Nothing
                    Return outFile
                End If

                ' Display path: the window is made visible and the live object is handed to
                ' HwpViewerForm, which opens the saved file; any failure here is swallowed, so the
                ' path is still returned.
                Try
                    Try
                        hwp.XHwpWindows.Item(0).Visible = True
                    Catch
                    End Try

                    Dim hwpViewer As New DevExpress.WindowsMailClient.Win.Forms.HwpViewerForm()
                    hwpViewer.InitHwp(hwp)
                    hwpViewer.OpenFile(outFile)
                    hwpViewer.Show()

                Catch
                End Try

                ' Only the field is cleared; HWP is not quit here, so the running instance stays
                ' with the viewer.
                hwp = Nothing
                Return outFile

            Catch ex As Exception
                Try
                    DevExpress.XtraSplashScreen.SplashScreenManager.CloseDefaultWaitForm()
                Catch
                End Try
                EduMsg.Show("한글 변환 중 오류가 발생했습니다." & vbCrLf & ex.Message,
                           "특별실/전담 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' hwp may still be Nothing if the exception came before it was created, so Quit is
                ' only attempted on an existing object.
                If hwp IsNot Nothing Then
                    Try
                        hwp.Quit()
                    Catch
                    End Try
                    hwp = Nothing
                End If
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' A Nothing value is written as an empty string, and any error from PutFieldText is
        ''' ignored, so a field the template lacks is silently skipped.
        ''' </summary>
        Private Sub SafePut(fieldName As String, value As String)
            Try
                hwp.PutFieldText(fieldName, If(value, ""))
            Catch
            End Try
        End Sub

        ' SQL 이스케이프
        Private Function Esc(t As String) As String
            ' Nothing becomes an empty string; backslashes are doubled, then single quotes, e.g.
            ' O'K\ becomes O''K\\.
            If t Is Nothing Then Return ""
            Return t.Replace("\", "\\").Replace("'", "''")
        End Function

        ' ════════════════════════════════════════
        ' 1. 특별실 전체/학년 배정표 → 특별실종합.ssh
        ' ════════════════════════════════════════
        Public Function ExportRoomTotal(s As FarPoint.Win.Spread.SheetView, perPeriodRows As Integer) As String
            ' Walks sheet rows from 1, skipping rows with empty column 0. The first character of
            ' column 0 gives a grade digit, and period counts non-empty rows from 1 to
            ' perPeriodRows, then wraps. Fields are named grade*100+period, then "0", then column.
            ' Example: text starting "3" on the second counted period, column 4, gives 302, so
            ' field "30204".
            Return RunExport("특별실종합.ssh", "특별실 전체배정표", Sub()
                                                          SafePut("학교", schoolFull)
                                                          SafePut("학년도", tyear & "학년도")

                                                          Dim period As Integer = 1
                                                          For r As Integer = 1 To s.RowCount - 1
                                                              Dim timeText As String = If(s.Cells(r, 0).Text, "")
                                                              If timeText = "" Then Continue For

                                                              ' Val of a non-digit first character yields 0, so
                                                              ' such a row keys on the period alone, e.g. "2" and
                                                              ' field "201".
                                                              Dim hakKoo As Integer = CInt(Val(timeText.Substring(0, 1))) * 100 + period
                                                              period += 1
                                                              If period > perPeriodRows Then period = 1

                                                              ' Columns 1 to 6 each fill their own field, with a
                                                              ' column digit of 1 to 6.
                                                              For c As Integer = 1 To 6
                                                                  Dim text As String = If(s.Cells(r, c).Text, "")
                                                                  SafePut(hakKoo.ToString() & "0" & c.ToString(), text)
                                                              Next
                                                          Next

                                                          ' 빈 셀(건너뜀) 제거 및 병합
                                                          MergeRoomCells()
                                                      End Sub)
        End Function

        ' 비어있는 행 자동 삭제 및 내용 같은 셀 병합 로직
        Private Sub MergeRoomCells()
            ' Starts on field "10101", selects that cell and walks down for 159 steps, reading the
            ' field names at the cursor. An empty cell below has its row deleted. Equal text above
            ' and below is merged into one cell. The whole walk shares one Try, so the first
            ' failure stops the rest of the merging without reporting.
            Try
                hwp.MoveToField("10101", 0)
                hwp.Run("TableCellBlock")
                For i As Integer = 1 To 159
                    Dim curCell As String = hwp.GetCurFieldName()
                    hwp.Run("TableLowerCell")
                    Dim belowCell As String = hwp.GetCurFieldName()

                    Dim curText As String = hwp.GetFieldText(curCell)
                    Dim belowText As String = hwp.GetFieldText(belowCell)

                    ' After deleting the row, the cursor returns to curCell, so the next step
                    ' compares the same cell with the row that moved up under it.
                    If belowText = "" Then
                        hwp.MoveToField(belowCell)
                        hwp.Run("TableDeleteRow")
                        hwp.MoveToField(curCell)
                    ElseIf curText = belowText Then
                        ' The lower cell is cleared before merging and the text is rewritten into
                        ' curCell afterwards, so the merged cell holds one copy of it.
                        hwp.PutFieldText(belowCell, "")
                        hwp.MoveToField(belowCell)
                        hwp.Run("TableCellBlock")
                        hwp.Run("TableCellBlockExtend")
                        hwp.Run("TableUpperCell")
                        hwp.Run("TableMergeCell")
                        hwp.PutFieldText(curCell, curText)
                    End If
                Next
                ' Leaves the cursor back on the first field once the walk ends.
                hwp.MoveToField("10101", 0)
                hwp.Run("TableCellBlockExtend")
            Catch
            End Try
        End Sub

        ''' <summary>전담교사 1명의 배정표 데이터를 로드해서 맵으로 리턴. 키 = "요일,교시" 값 = 셀 내용.</summary>
        Private Function LoadPlanMap(teacherSlot As String, hakki As String) As Dictionary(Of String, String)
            ' Keys are "day,time" with zero-based numbers, e.g. "2,3"; a later row for the same
            ' slot overwrites an earlier one.
            Dim map As New Dictionary(Of String, String)

            ' [API 전환 경로]
            Try
                ' If the API returns any list, even an empty one, its map is returned and the
                ' database is never queried; only Nothing or an exception falls through to the
                ' database path.
                Dim rows = EduApiClient.TukPlanLoad(sido(), schoolFull, tyear, hakki, teacherSlot)
                If rows IsNot Nothing Then
                    For Each r In rows
                        ' A missing or non-numeric day or time becomes 0 through Val, so such rows
                        ' land in slot "0,0".
                        Dim day As Integer = CInt(Val(If(r.ContainsKey("day"), r("day"), "0")))
                        Dim time As Integer = CInt(Val(If(r.ContainsKey("time"), r("time"), "0")))
                        Dim subject As String = If(r.ContainsKey("subject"), If(r("subject"), ""), "")
                        Dim grade As String = If(r.ContainsKey("grade"), If(r("grade"), ""), "")
                        Dim cls As String = If(r.ContainsKey("cls"), If(r("cls"), ""), "")
                        ' A trailing 반 is stripped so the class shows as a bare number in the cell
                        ' text.
                        If cls.EndsWith("반") Then cls = cls.Substring(0, cls.Length - 1)
                        Dim room As String = If(r.ContainsKey("room"), If(r("room"), ""), "")
                        ' Both values are required because their first characters are taken just
                        ' below.
                        If grade = "" OrElse subject = "" Then Continue For
                        ' Example: subject 과학, grade 5학년 and class 2반 give 과(5-2); a room of two
                        ' or more characters is appended on a new line, and a one-character room
                        ' is dropped.
                        Dim cell As String = subject.Substring(0, 1) & "(" & grade.Substring(0, 1) & "-" & cls & ")"
                        If room.Length > 1 Then cell &= vbCrLf & room
                        map(day & "," & time) = cell
                    Next
                    Return map
                End If
            Catch
            End Try
            ' [/API 전환 경로]

            ' ── 호환 경로: DB 직결 ──
            Dim db As New MariaDB()

            ' Direct database path: if the connection fails, the empty map is returned.
            Try
                db.DBConnect = LegacyWebDb.ConnTuk
                If Not db.Connect() Then
                    Return map
                End If
                db.Close()

                ' Every filter value passes through Esc. Columns are read by position 0 to 5, so
                ' the select order must stay as written. The sixth column, xTName, fills the
                ' second line of the cell.
                If db.ExecuteRead($"Select DISTINCT xDay, xTime, xSubject, xGrade, xClass, xTName From TB_PLAN Where xSido='{Esc(sido())}' And xSchool='{Esc(schoolFull)}' And xYear='{Esc(tyear)}' And xHakki='{Esc(hakki)}' And xTeacher='{Esc(teacherSlot)}'") Then
                    Do While db.ReadNext()
                        Dim day As Integer = CInt(Val(If(db.Read(0), "0").ToString()))
                        Dim time As Integer = CInt(Val(If(db.Read(1), "0").ToString()))
                        Dim subject As String = If(db.Read(2), "").ToString()
                        Dim grade As String = If(db.Read(3), "").ToString()
                        Dim cls As String = If(db.Read(4), "").ToString()
                        If cls.EndsWith("반") Then cls = cls.Substring(0, cls.Length - 1)
                        Dim room As String = If(db.Read(5), "").ToString()
                        If grade = "" OrElse subject = "" Then Continue Do
                        Dim cell As String = subject.Substring(0, 1) & "(" & grade.Substring(0, 1) & "-" & cls & ")"
                        If room.Length > 1 Then cell &= vbCrLf & room
                        map(day & "," & time) = cell
                    Loop
                End If
                ' Close and Exit run on both the normal and the failure path; after an exception,
                ' whatever was mapped before it is still returned.
                db.Close()
                db.Exit()
            Catch
                Try
                    db.Close()
                Catch
                End Try
                Try
                    db.Exit()
                Catch
                End Try
            End Try
            Return map
        End Function

        ' ════════════════════════════════════════
        ' 2. 전담교사 개별 시간표 → 전담시간표개별.ssh
        ' teacherSlot = 학사일정 기준 전담교사 슬롯 (DB 쿼리 키)
        ' teacherName = 화면 표시용 교사 이름
        ' ════════════════════════════════════════
        Public Function ExportJeondamIndividual(teacherSlot As String, teacherName As String, hakki As String) As String
            ' Fills fields named "1", then the weekday, then the period counted from 1. Example:
            ' day 2 and time 0 give "1수1". Days outside 0 to 4 are skipped.
            Return RunExport("전담시간표개별.ssh", teacherName & " 전담시간표", Sub()
                                                                  SafePut("제목", "시 간 표")
                                                                  SafePut("학교", "전담교사 : " & teacherName)

                                                                  Dim map = LoadPlanMap(teacherSlot, hakki)
                                                                  For Each kv In map
                                                                      Dim parts = kv.Key.Split(","c)
                                                                      ' The keys were built from integers in LoadPlanMap,
                                                                      ' so both parts convert without error.
                                                                      Dim day As Integer = CInt(parts(0))
                                                                      Dim time As Integer = CInt(parts(1))
                                                                      If day < 0 OrElse day > 4 Then Continue For
                                                                      SafePut("1" & dayNames(day) & (time + 1).ToString(), kv.Value)
                                                                  Next
                                                              End Sub)
        End Function

        ' ════════════════════════════════════════
        ' 3. 전담교사 전체 시간표 → 전담종합시간표.ssh
        ' teachers: 각 항목 = (teacherSlot, teacherName, subject, grade, cls) 튜플
        ' teacherSlot = 학사일정 기준 전담교사 슬롯 (DB 쿼리 키)
        ' ════════════════════════════════════════
        Public Function ExportJeondamAll(teachers As List(Of Tuple(Of String, String, String, String, String)),
                                         hakki As String) As String

            ' Each teacher gets a 1-based index, a title "name(subject_grade_class)" in field
            ' 특idx, and one LoadPlanMap call. Its cells go to 특, then the index, the weekday and
            ' the period. Example: third teacher, day 0, time 4 gives "특3월5".
            Return RunExport("전담종합시간표.ssh", "전담교사 시간표 전체", Sub()
                                                              SafePut("제목", "전담교사 시간표")
                                                              SafePut("학교", schoolFull)
                                                              SafePut("학년도", tyear & "학년도")

                                                              Dim idx As Integer = 0
                                                              For Each t In teachers
                                                                  idx += 1
                                                                  ' The template has slots for 20 teachers; any later
                                                                  ' teacher in the list is ignored.
                                                                  If idx > 20 Then Exit For
                                                                  Dim titleText As String = t.Item2 & "(" & t.Item3 & "_" & t.Item4 & "_" & t.Item5 & ")"
                                                                  SafePut("특" & idx, titleText)

                                                                  ' 행마다 해당 교사의 plan 행을 조회용 맵에서 취득.
                                                                  ' t.Item1이 해당 교사의 teacherSlot (학사일정 키)
                                                                  Dim map = LoadPlanMap(t.Item1, hakki)
                                                                  For Each kv In map
                                                                      Dim parts = kv.Key.Split(","c)
                                                                      Dim day As Integer = CInt(parts(0))
                                                                      Dim time As Integer = CInt(parts(1))
                                                                      If day < 0 OrElse day > 4 Then Continue For
                                                                      SafePut("특" & idx & dayNames(day) & (time + 1).ToString(), kv.Value)
                                                                  Next
                                                              Next
                                                          End Sub)
        End Function

        ''' <summary>
        ''' Region value used as a filter by both the API call and the database query; Nothing
        ''' becomes an empty string.
        ''' </summary>
        Private Function sido() As String
            Return If(AppSettings.gCity, "")
        End Function

        ' ════════════════════════════════════════
        ' 4. 전담 주당 수업시수 배당표 → 전담실제수업시수.ssh
        ' ════════════════════════════════════════
        Public Function ExportWeeklyAlloc(s As FarPoint.Win.Spread.SheetView) As String
            ' Rows 3 to 43, step 2, map in turn to template rows 3 to 23. A visible row fills
            ' title fields from sheet columns 0 to 3 and value fields from columns 11 to 100.
            ' Fields i-91 and i-92 take columns 101 and 105. A hidden row deletes its template
            ' row.
            Return RunExport("전담실제수업시수.ssh", "전담 주당 수업시수 배당표", Sub()
                                                              SafePut("년학기", tyear & "학년도")
                                                              SafePut("학반이름", schoolFull)

                                                              Dim i As Integer = 3
                                                              For r As Integer = 3 To 44 Step 2
                                                                  If s.GetRowVisible(r) Then
                                                                      For j As Integer = 0 To 3
                                                                          SafePut("제목" & i & "-" & (j + 1).ToString(), s.Cells(r, j).Text)
                                                                      Next
                                                                      ' q advances for hidden columns too, so it always
                                                                      ' equals c minus 10 and field numbers stay tied to
                                                                      ' sheet columns; e.g. column 26 fills "i-16".
                                                                      Dim q As Integer = 1
                                                                      For c As Integer = 11 To 100
                                                                          If s.GetColumnVisible(c) Then
                                                                              SafePut(i & "-" & q.ToString(), s.Cells(r, c).Text)
                                                                              SafePut(i & "-91", s.Cells(r, 101).Text)
                                                                              SafePut(i & "-92", s.Cells(r, 105).Text)
                                                                          Else
                                                                              ' A hidden sheet column deletes the template column
                                                                              ' holding field "1-(c-10)". After the first deletion
                                                                              ' that field is gone, so later rows skip it and each
                                                                              ' column is removed once.
                                                                              If hwp.FieldExist("1-" & (c - 10).ToString()) Then
                                                                                  hwp.MoveToField("1-" & (c - 10).ToString())
                                                                                  hwp.Run("TableDeleteColumn")
                                                                              End If
                                                                          End If
                                                                          q += 1
                                                                      Next
                                                                  Else
                                                                      If hwp.FieldExist("제목" & i & "-1") Then
                                                                          hwp.MoveToField("제목" & i & "-1")
                                                                          hwp.Run("TableDeleteRow")
                                                                      End If
                                                                  End If
                                                                  i += 1
                                                              Next

                                                              ' Rows 55 to 62 fill template rows from 28 upward.
                                                              ' Here i only advances on visible rows, so hidden
                                                              ' rows are packed out instead of deleted.
                                                              i = 28
                                                              For r As Integer = 55 To 62
                                                                  If s.GetRowVisible(r) Then
                                                                      Dim q As Integer = 1
                                                                      For c As Integer = 11 To 100
                                                                          If s.GetColumnVisible(c) Then
                                                                              SafePut(i & "-" & q.ToString(), s.Cells(r, c).Text)
                                                                              SafePut(i & "-91", s.Cells(r, 101).Text)
                                                                              SafePut(i & "-92", s.Cells(r, 105).Text)
                                                                          End If
                                                                          q += 1
                                                                      Next
                                                                      i += 1
                                                                  End If
                                                              Next

                                                              ' 하단 학년 합/감 행 (50~53, 63~64)
                                                              For r As Integer = 50 To 64
                                                                  ' Totals rows map 50–53 to template rows 24–27 and
                                                                  ' 63–64 to 34–35. Other rows in the range get pp -1
                                                                  ' and are skipped.
                                                                  If Not s.GetRowVisible(r) Then Continue For
                                                                  Dim pp As Integer = -1
                                                                  Select Case r
                                                                      Case 50 : pp = 24
                                                                      Case 51 : pp = 25
                                                                      Case 52 : pp = 26
                                                                      Case 53 : pp = 27
                                                                      Case 63 : pp = 34
                                                                      Case 64 : pp = 35
                                                                  End Select
                                                                  If pp < 0 Then Continue For
                                                                  ' Only the first column of each 15-column group (11,
                                                                  ' 26, … 86) is written, into fields 1, 16, 31, 46,
                                                                  ' 61 and 76.
                                                                  For Each c In {11, 26, 41, 56, 71, 86}
                                                                      SafePut(pp & "-" & (c - 10).ToString(), s.Cells(r, c).Text)
                                                                  Next
                                                              Next

                                                              ' 학년별 병합
                                                              For Each c In {11, 26, 41, 56, 71, 86}
                                                                  ' Merges each group's cells across its visible
                                                                  ' columns in heading row 1 and the totals rows 24–27
                                                                  ' and 34–35.
                                                                  MergeGradeGroup(s, "1-" & (c - 10).ToString(), c)
                                                                  For r As Integer = 24 To 27
                                                                      MergeGradeGroup(s, r & "-" & (c - 10).ToString(), c)
                                                                  Next
                                                                  For r As Integer = 34 To 35
                                                                      MergeGradeGroup(s, r & "-" & (c - 10).ToString(), c)
                                                                  Next
                                                              Next
                                                          End Sub)
        End Function

        ''' <summary>
        ''' Blocks the field's cell, then moves right once per visible column among startCol to
        ''' startCol+14 and steps back left once before merging. Example: with 5 visible columns,
        ''' including the start, the cursor ends 4 cells right, so the merge spans 5 cells. A
        ''' missing field, or any error, leaves the table unchanged.
        ''' </summary>
        Private Sub MergeGradeGroup(s As FarPoint.Win.Spread.SheetView, fieldName As String, startCol As Integer)
            Try
                If Not hwp.FieldExist(fieldName) Then Return
                hwp.MoveToField(fieldName)
                hwp.Run("TableCellBlock")
                hwp.Run("TableCellBlockExtend")
                For i As Integer = startCol To startCol + 14
                    If s.GetColumnVisible(i) Then hwp.Run("TableRightCell")
                Next
                hwp.Run("TableLeftCell")
                hwp.Run("TableMergeCell")
            Catch
            End Try
        End Sub

    End Class

End Namespace
