' Checks the rows of the active Spread sheet and builds short notice lines, and also fills, saves
' and reads back test rows. Row 0 is skipped, and the columns hold date (2), owner id (4), grade
' (5), class (6), event (7), subject (8), start period (9) and COL_END. The checks 행사일겹침줄, 시간중복줄
' and 없는과목줄 each cap their notices at eight lines plus a "…" marker, and they swallow errors so a
' failed check returns what it had gathered. Apply중복힌트 reuses 시간중복줄 only for its row set and
' colours the clashing period cells. RunAutoSaveTest and RunWebSeed fill the sheet, save with
' suppressMsgBox set, check the owner's rows on the server or web database, log to a file under
' the base path and close the form. ResolveIdentity sets myId, myName, myGubun and 편집가능, which
' these helpers and the owner routing in 시간중복줄 rely on.
Imports System.ComponentModel
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms

    Partial Public Class BigyoHangsaForm
        Inherits EduXtraForm

        ' 신분: 교사 아이디/이름/구분

        ''' <summary>입력 단계 검사: 학년행사에서 '행사일'로 잡힌 날에 들어간 줄을 찾아 알린다.</summary>
        Private Function 행사일겹침줄() As List(Of String)
            ' The notice list is returned even when an exception stops the scan partway, so the
            ' caller gets whatever was found before the failure.
            Dim lines As New List(Of String)
            Try
                ' Per-grade cache mapping a normalised date to an event name, holding only 학년행사
                ' rows whose 적용과목 is "행사일", so each grade's table is loaded at most once per call.
                Dim gradeHolidays As New Dictionary(Of Integer, Dictionary(Of String, String))
                Dim sv = Spread.ActiveSheet
                For r As Integer = 1 To sv.RowCount - 1
                    Dim grade As Integer = GradeInt(CellText(sv, r, 5))
                    Dim ds As String = WeeklyHangsaHelper.NormDate(CellText(sv, r, 2))
                    ' Rows without a usable grade (GradeInt below 1) or a date that normalises to
                    ' something non-empty are ignored.
                    If grade < 1 OrElse ds = "" Then Continue For
                    If Not gradeHolidays.ContainsKey(grade) Then
                        Dim hmap As New Dictionary(Of String, String)
                        ' If loading the grade's table fails, hmap stays empty and is still cached
                        ' below, so that grade is not queried again and its rows produce no
                        ' notice.
                        Try
                            Dim ht = EasyEduDb.Get학년행사(grade)
                            If ht IsNot Nothing AndAlso ht.Columns.Contains("적용과목") Then
                                For Each hr As DataRow In ht.Rows
                                    If hr("적용과목").ToString.Trim <> "행사일" Then Continue For
                                    Dim hd As String = WeeklyHangsaHelper.NormDate(hr("날짜").ToString)
                                    ' A later table row with the same date overwrites an earlier
                                    ' one, so only the last event name for that date is shown.
                                    If hd <> "" Then hmap(hd) = hr("행사명").ToString.Trim
                                Next
                            End If
                        Catch
                        End Try
                        gradeHolidays(grade) = hmap
                    End If
                    ' Both the sheet date and the table date pass through the same NormDate, so
                    ' their formats only need to agree after normalisation.
                    If gradeHolidays(grade).ContainsKey(ds) Then
                        lines.Add("  · " & CellText(sv, r, 2) & " " & CellText(sv, r, 7) &
                                  " — " & CStr(grade) & "학년은 그날 행사일(" & gradeHolidays(grade)(ds) & ")이라 수업이 없습니다")
                        ' After the eighth notice a "…" line is appended and the scan stops, so
                        ' the list never exceeds nine entries.
                        If lines.Count >= 8 Then lines.Add("  · …") : Exit For
                    End If
                Next
            Catch
            End Try
            Return lines
        End Function

        ''' <summary>같은 학년·반·날짜·교시에 다른 행사가 2건 잡힌 줄을 찾아 안내문과 겹친 행 번호로 돌려준다.
        ''' 교시가 안 겹치면(서로 다른 시간에 하는 일) 무시.</summary>
        Private Sub 시간중복줄(mine As List(Of String), others As List(Of String), Optional dupRows As HashSet(Of Integer) = Nothing)
            ' The whole body is guarded; on error, mine, others and dupRows keep whatever was
            ' added before the failure.
            Try
                Dim sv = Spread.ActiveSheet
                ' items keeps the sheet row numbers that pass the filter below, and every
                ' dictionary is keyed by that row number.
                Dim items As New List(Of Integer)
                Dim dates As New Dictionary(Of Integer, String)
                Dim grades As New Dictionary(Of Integer, Integer)
                Dim bans As New Dictionary(Of Integer, Integer)
                Dim psts As New Dictionary(Of Integer, Integer)
                Dim pens As New Dictionary(Of Integer, Integer)
                For r As Integer = 1 To sv.RowCount - 1
                    Dim ds As String = NormDate(CellText(sv, r, 2))
                    Dim gr As Integer = GradeInt(CellText(sv, r, 5))
                    Dim ps As Integer = ParsePeriod(CellText(sv, r, 9))
                    ' Only rows with an eight-character normalised date, a grade and a start
                    ' period take part; other rows are never reported or highlighted.
                    If ds.Length <> 8 OrElse gr < 1 OrElse ps < 1 Then Continue For
                    Dim pe As Integer = ParsePeriod(CellText(sv, r, COL_END))
                    ' A blank or smaller end period is clamped to the start, so a row with "3교시"
                    ' and an empty end counts as period 3 alone.
                    If pe < ps Then pe = ps
                    items.Add(r) : dates(r) = ds : grades(r) = gr : bans(r) = BanInt(CellText(sv, r, 6))
                    psts(r) = ps : pens(r) = pe
                Next
                ' Every pair of kept rows is compared exactly once (a before b), so 4 kept rows
                ' give 6 comparisons.
                For a As Integer = 0 To items.Count - 2
                    For b As Integer = a + 1 To items.Count - 1
                        Dim i As Integer = items(a), j As Integer = items(b)
                        If dates(i) <> dates(j) OrElse grades(i) <> grades(j) Then Continue For
                        ' 같은 학년, 반이 다르면 다른 줄. 한쪽이라도 반 구분이 없는 전학년 행사면 같은 학년 취급
                        If bans(i) <> bans(j) AndAlso bans(i) <> 0 AndAlso bans(j) <> 0 Then Continue For
                        ' The shared periods are [larger start, smaller end]; 2~4 against 3~5
                        ' gives 3~4, while 2~2 against 3~3 gives st 3 > en 2 and is skipped.
                        Dim st As Integer = Math.Max(psts(i), psts(j))
                        Dim en As Integer = Math.Min(pens(i), pens(j))
                        If st > en Then Continue For                        ' 교시 안 겹침 → 무시
                        Dim ownerI As String = CellText(sv, i, 4), ownerJ As String = CellText(sv, j, 4)
                        ' bothMine drives the routing below: a clash goes to mine only when both
                        ' rows are owned by myId, and any clash involving another owner goes to
                        ' others.
                        Dim bothMine As Boolean = (ownerI = myId AndAlso ownerJ = myId)
                        Dim eventI As String = CellText(sv, i, 7), eventJ As String = CellText(sv, j, 7)
                        ' 같은 줄이 두 번 적힌 것(같은 반·같은 교시·같은 행사)
                        Dim isDupLine As Boolean = (bans(i) = bans(j) AndAlso psts(i) = psts(j) AndAlso pens(i) = pens(j) AndAlso
                                                     eventI = eventJ)
                        ' Shows "3교시" when a single period is shared and "3~4교시" for a range.
                        Dim pstr As String = If(st = en, CStr(st) & "교시", st & "~" & en & "교시")
                        ' dates(i) is read as yyyymmdd, so "20260305" becomes "3.5" with the
                        ' leading zeros dropped.
                        Dim dlabel As String = dates(i).Substring(4, 2).TrimStart("0"c) & "." & dates(i).Substring(6, 2).TrimStart("0"c)
                        ' A class number is shown only when both rows name one; if either is 0
                        ' (whole grade) the label is "전반".
                        Dim ban As String = If(bans(i) <> 0 AndAlso bans(j) <> 0, bans(i) & "반", "전반")
                        Dim line As String = "  · " & dlabel & " " & grades(i) & "학년 " & ban & " " & pstr &
                            " — " & If(isDupLine, "같은 줄이 두 번(" & eventI & ")", eventI & " ↔ " & eventJ) &
                            If(bothMine, "", If(ownerI = ownerJ, " [같은 담당: " & ownerI & "]", " [" & If(ownerI = myId, ownerJ, ownerI) & "]"))
                        Dim lst As List(Of String) = If(bothMine, mine, others)
                        ' Each list takes eight lines and then one "…" marker; later clashes add
                        ' no text.
                        If lst.Count < 8 Then
                            lst.Add(line)
                        ElseIf lst.Count = 8 Then
                            lst.Add("  · …")
                        End If
                        ' Rows are recorded for every clash, including those past the eight-line
                        ' cap, so highlighting covers them all; the HashSet absorbs repeats.
                        If dupRows IsNot Nothing Then dupRows.Add(i) : dupRows.Add(j)
                    Next
                Next
            Catch
            End Try
        End Sub

        ''' <summary>시간 겹친 두 줄의 교시 칸을 빨갛게 보여 준다(알림 — 강제 막기 아님).</summary>
        Private Sub Apply중복힌트()
            Try
                ' Returns before touching ActiveSheet when the workbook holds no sheets.
                If Spread.Sheets.Count = 0 Then Exit Sub
                Dim sv = Spread.ActiveSheet
                Dim dups As New HashSet(Of Integer)
                ' The two notice lists are thrown away; only the clashing row numbers are used
                ' here.
                Dim m As New List(Of String), o As New List(Of String)
                시간중복줄(m, o, dups)
                ' Every data row is repainted, and rows outside dups go back to Color.Empty, so
                ' highlights from an earlier call disappear once the clash is gone.
                For r As Integer = 1 To sv.RowCount - 1
                    Dim dup As Boolean = dups.Contains(r)
                    ' Only the start-period column 9 and COL_END are coloured.
                    For Each c In {9, COL_END}
                        sv.Cells(r, c).BackColor = If(dup, Color.FromArgb(255, 214, 214), Color.Empty)
                        sv.Cells(r, c).ForeColor = If(dup, Color.FromArgb(180, 25, 25), Color.Empty)
                    Next
                Next
            Catch
            End Try
        End Sub

        ''' <summary>학년 과목표에 없는 과목으로 수업한 줄 → 안내.</summary>
        Private Function 없는과목줄() As List(Of String)
            Dim lines As New List(Of String)
            Try
                Dim sv = Spread.ActiveSheet
                For r As Integer = 1 To sv.RowCount - 1
                    Dim grade As Integer = GradeInt(CellText(sv, r, 5))
                    ' The subject comes from column 8, trimmed; rows with a blank subject or no
                    ' grade are not checked.
                    Dim subj As String = CellText(sv, r, 8).Trim
                    If grade < 1 OrElse subj = "" Then Continue For
                    ' Array.IndexOf compares strings exactly, so a subject must match an entry of
                    ' 과목목록(grade) character for character to pass.
                    If Array.IndexOf(과목목록(grade), subj) < 0 Then
                        lines.Add("  · " & CellText(sv, r, 2) & " " & CellText(sv, r, 7) &
                                  " — " & CStr(grade) & "학년에 없는 '" & subj & "'")
                        ' Same cap as the other checks: eight notices, a "…" line, then the scan
                        ' stops.
                        If lines.Count >= 8 Then lines.Add("  · …") : Exit For
                    End If
                Next
            Catch
            End Try
            Return lines
        End Function

        ' 저장 자동검증: 1행에 시험 행사를 써 넣고 저장한 뒤,
        ' 서버(또는 웹 DB)에서 내 소유 행을 다시 읽어 로그로 남긴다.
        Public Sub RunAutoSaveTest()
            ' The log lives under AppSettings.GetBasePath(), and WriteAllText below replaces the
            ' contents left by any earlier run.
            Dim logPath As String = IO.Path.Combine(AppSettings.GetBasePath(), "bigyo_save_test.log")
            Try
                System.IO.File.WriteAllText(logPath,
                    "=== 비교과 저장 자동검증 ===" & Environment.NewLine &
                    "신분 myId=" & myId & " myName=" & myName & " 구분=" & myGubun & " 편집가능=" & 편집가능 & Environment.NewLine &
                    "학교=" & AppSettings.gCity & "/" & AppSettings.gSchool & " 연도=" & AppSettings.gYear & Environment.NewLine)

                ' Identities without edit rights only log and close; leaving from inside the Try
                ' still runs the Finally block.
                If Not 편집가능 Then
                    System.IO.File.AppendAllText(logPath, "편집불가 신분 → 저장 테스트 스킵" & Environment.NewLine)
                    MyBase.Close() : Exit Sub
                End If

                ' 학년도 시작일 이후 첫 목요일로 1행을 채운다.
                Dim sv = Spread.ActiveSheet
                ' Steps day by day to the first Thursday on or after 학년도시작일; a Monday start moves
                ' 3 days, and a Thursday start stays put.
                Dim firstThu = AppSettings.학년도시작일
                While firstThu.DayOfWeek <> DayOfWeek.Thursday : firstThu = firstThu.AddDays(1) : End While
                ' Row 1 is overwritten whatever it held, giving one Thursday, grade 2,
                ' whole-class, period-3 event owned by myId and marked "AUTOTEST" in COL_BIGO.
                Dim fixedRow = 1
                sv.Cells(fixedRow, 2).Value = firstThu.ToString("yyyy.MM.dd")
                sv.Cells(fixedRow, 3).Value = WeekdayKor(firstThu)
                sv.Cells(fixedRow, 5).Value = "2학년"
                sv.Cells(fixedRow, 6).Value = "전반"
                sv.Cells(fixedRow, 7).Value = "급식지도"
                sv.Cells(fixedRow, 9).Value = "3교시"
                sv.Cells(fixedRow, COL_END).Value = "3교시"
                sv.Cells(fixedRow, COL_TOPIC).Value = "골고루 먹기"
                sv.Cells(fixedRow, COL_BIGO).Value = "AUTOTEST"
                sv.Cells(fixedRow, 4).Value = myId
                sv.Cells(fixedRow, COL_DAMDANG).Value = myName
                ' Logs row 1 as CellText reads it before the save, together with currentFilter and
                ' the sheet's RowCount.
                System.IO.File.AppendAllText(logPath,
                    "쓴직후 r" & fixedRow & ": date=" & CellText(sv, fixedRow, 2) &
                    " event=" & CellText(sv, fixedRow, 7) & " owner=" & CellText(sv, fixedRow, 4) &
                    " grade=" & CellText(sv, fixedRow, 5) & " / currentFilter=" & currentFilter &
                    " rowCount=" & sv.RowCount & Environment.NewLine)

                suppressMsgBox = True          ' 안내 대화창·열람창 억제(자동검증)
                OnSave()                        ' 저장
                suppressMsgBox = False
                ' Logging row 1 again after OnSave shows whether saving changed or cleared the
                ' sheet's first row.
                System.IO.File.AppendAllText(logPath,
                    "저장직후 r" & fixedRow & ": date=" & CellText(sv, fixedRow, 2) & " event=" & CellText(sv, fixedRow, 7) & Environment.NewLine)

                ' 서버(또는 웹 DB)에서 내 소유 행을 다시 읽어 확인한다.
                Dim readBack As String = "(읽기 실패)"
                Dim apiRows As List(Of Dictionary(Of String, String)) = Nothing
                ' The API is asked only when UseServerApi() is true; if it is false or BigyoLoad
                ' returns Nothing, the database branch is used instead.
                If EduApiClient.UseServerApi() Then
                    apiRows = EduApiClient.BigyoLoad(AppSettings.gCity, FixSchool(AppSettings.gSchool), AppSettings.gYear)
                End If
                If apiRows IsNot Nothing Then
                    Dim parts As New List(Of String)
                    ' Only rows whose "owner" equals myId are kept, and a missing key reads as "".
                    ' The keys x4, x5, x6 and x2 are logged as grade, class, event and date.
                    For Each row In apiRows
                        Dim ow As String = If(row.ContainsKey("owner"), row("owner"), "")
                        If ow <> myId Then Continue For
                        parts.Add("[서버] 소유=" & ow & " 학년=" & If(row.ContainsKey("x4"), row("x4"), "") & " 반=" &
                                  If(row.ContainsKey("x5"), row("x5"), "") & " 행사=" & If(row.ContainsKey("x6"), row("x6"), "") &
                                  " 날짜=" & If(row.ContainsKey("x2"), row("x2"), ""))
                    Next
                    readBack = "(서버 API) " & parts.Count & "행: " & String.Join(" | ", parts)
                Else
                    Dim db As Connector3.MariaDB = Nothing
                    Try
                        db = New Connector3.MariaDB()
                        db.DBConnect = WebConn
                        If db.Connect() Then
                            Dim schF As String = FixSchool(AppSettings.gSchool)
                            db.Close()
                            ' Each value passes through EscSql before being inlined. Filtering on
                            ' xClassId = myId mirrors the owner check on the API path, and the
                            ' column order fixes the SafeRead indices 0 to 6 used below.
                            Dim sqlQ As String = "Select xClassId,x4,x5,x6,x7,x2,x15 From TB_HangsaBigyo " &
                                                 "Where xSido='" & EscSql(AppSettings.gCity) & "' And xSchool='" & EscSql(schF) & "' " &
                                                 "And xYear='" & EscSql(AppSettings.gYear) & "' And xClassId='" & EscSql(myId) & "'"
                            If db.ExecuteRead(sqlQ) Then
                                Dim parts As New List(Of String)
                                While db.ReadNext()
                                    parts.Add("소유=" & SafeRead(db, 0) & " 학년=" & SafeRead(db, 1) & " 반=" &
                                              SafeRead(db, 2) & " 행사=" & SafeRead(db, 3) & " 시작=" & SafeRead(db, 4) &
                                              " 날짜=" & SafeRead(db, 5) & " 담당=" & SafeRead(db, 6))
                                End While
                                readBack = parts.Count & "행: " & String.Join(" | ", parts)
                            End If
                            db.[Exit]()
                        End If
                    Catch ex As Exception
                        ' Any exception in the database branch puts its message into readBack, and
                        ' closing the connection is wrapped again so a second error cannot escape.
                        readBack = "웹 읽기 오류: " & ex.Message
                        Try : db.[Exit]() : Catch : End Try
                    End Try
                End If
                System.IO.File.AppendAllText(logPath,
                    "웹 왕복 조회 결과 = " & readBack & Environment.NewLine &
                    "=== 완료 ===" & Environment.NewLine)
            Catch ex As Exception
                Try
                    System.IO.File.AppendAllText(logPath, "테스트 예외: " & ex.Message & Environment.NewLine)
                Catch
                End Try
            Finally
                suppressMsgBox = False    ' 예외로 빠져도 반드시 복원
                MyBase.Close()   ' 저장 처리가 끝나면(또는 실패해도) 창을 닫음
            End Try
        End Sub

        ' 검증용 시드 데이터 — 담당(id)별 비교과 행사를 시트에 채워 저장하고,
        ' 서버에서 내 소유 행이 몇 건인지 로그로 확인한다.
        Public Sub RunWebSeed()
            ' Uses its own log file, which WriteAllText below overwrites on each run.
            Dim logPath As String = IO.Path.Combine(AppSettings.GetBasePath(), "bigyo_seed.log")
            Try
                System.IO.File.WriteAllText(logPath,
                    "=== 비교과 웹 시드 ===" & Environment.NewLine &
                    "신분 myId=" & myId & " myName=" & myName & " 편집가능=" & 편집가능 & Environment.NewLine &
                    "학교=" & AppSettings.gCity & "/" & FixSchool(AppSettings.gSchool) & " 연도=" & AppSettings.gYear & Environment.NewLine)

                If Not 편집가능 Then
                    System.IO.File.AppendAllText(logPath, "편집불가 신분 → 시드 스킵" & Environment.NewLine)
                    MyBase.Close() : Exit Sub
                End If

                currentFilter = myId
                Dim sv = Spread.ActiveSheet
                ClearDataRows()
                ' Seed rows are written from row 1 downward, one per entry of SeedRowsFor(myId),
                ' after ClearDataRows has emptied the sheet.
                Dim r As Integer = 1
                For Each seed As String() In SeedRowsFor(myId)
                    ' Each seed date is yyyymmdd text, so "20260305" becomes 2026-03-05, written
                    ' as "2026.03.05" alongside its weekday.
                    Dim dt As New DateTime(CInt(seed(0).Substring(0, 4)), CInt(seed(0).Substring(4, 2)), CInt(seed(0).Substring(6, 2)))
                    sv.Cells(r, 2).Value = dt.ToString("yyyy.MM.dd")
                    sv.Cells(r, 3).Value = WeekdayKor(dt)
                    sv.Cells(r, 5).Value = seed(1)
                    sv.Cells(r, 6).Value = seed(2)
                    sv.Cells(r, 7).Value = seed(3)
                    sv.Cells(r, 8).Value = seed(4)
                    sv.Cells(r, 9).Value = seed(5)
                    sv.Cells(r, COL_END).Value = seed(6)
                    sv.Cells(r, COL_TOPIC).Value = seed(7)
                    sv.Cells(r, COL_BIGO).Value = ""
                    sv.Cells(r, 4).Value = myId
                    sv.Cells(r, COL_DAMDANG).Value = myName
                    r += 1
                Next

                ' suppressMsgBox is set around DoSave(True) to silence dialogs during the
                ' unattended run.
                suppressMsgBox = True
                DoSave(True)
                suppressMsgBox = False

                ' Unlike RunAutoSaveTest, this calls BigyoLoad without checking UseServerApi() and
                ' has no database fallback.
                Dim apiRows As List(Of Dictionary(Of String, String)) =
                    EduApiClient.BigyoLoad(AppSettings.gCity, FixSchool(AppSettings.gSchool), AppSettings.gYear)
                Dim mineCount As Integer = 0
                If apiRows IsNot Nothing Then
                    For Each row In apiRows
                        ' Counts rows whose owner is myId; the log shows -1 as the server total
                        ' when BigyoLoad returned Nothing.
                        If If(row.ContainsKey("owner"), row("owner"), "") = myId Then mineCount += 1
                    Next
                End If
                System.IO.File.AppendAllText(logPath,
                    "웹 저장 후 서버에서 내 소유 " & mineCount & "행 확인 (서버 총 " &
                    If(apiRows Is Nothing, -1, apiRows.Count) & "행)" & Environment.NewLine &
                    "=== 완료 ===" & Environment.NewLine)
            Catch ex As Exception
                Try
                    ' ex.ToString() is logged, so the stack trace is kept as well as the message.
                    System.IO.File.AppendAllText(logPath, "오류: " & ex.ToString() & Environment.NewLine)
                Catch
                End Try
            End Try
            ' Closing runs after the normal path and after a caught exception alike.
            Try
                MyBase.Close()
            Catch
            End Try
        End Sub

        ' 담당별 시드 행: 날짜, 학년, 반, 행사, 과목, 시작교시, 끝교시, 주제
        Private Function SeedRowsFor(id As String) As List(Of String())
            Dim rows As New List(Of String())
            ' Ids are compared exactly: "비-보건" and "비-상담" get their own sets, and any other id, ""
            ' included, gets the third set. Each array follows the order in the comment above,
            ' matching the seed(0) to seed(7) reads in RunWebSeed.
            If id = "비-보건" Then
                rows.Add({"20260306", "1학년", "전반", "손씻기 보건교육", "보건", "2교시", "2교시", "올바른 손씻기 6단계"})
                rows.Add({"20260320", "4학년", "전반", "성교육", "보건", "3교시", "3교시", "사춘기 몸의 변화"})
                rows.Add({"20260417", "6학년", "전반", "응급처치 교육", "보건", "5교시", "5교시", "심폐소생술 실습"})
            ElseIf id = "비-상담" Then
                rows.Add({"20260313", "5학년", "전반", "학교폭력 예방교육", "상담", "4교시", "4교시", "서로 존중하기"})
                rows.Add({"20260410", "3학년", "전반", "또래관계 상담", "상담", "5교시", "5교시", "친구와 사이좋게"})
            Else
                rows.Add({"20260305", "2학년", "전반", "급식지도", "창체(자)", "3교시", "3교시", "골고루 먹기"})
                rows.Add({"20260312", "3학년", "전반", "위생·손씻기 지도", "창체(자)", "4교시", "4교시", "식사 전 손씻기"})
                rows.Add({"20260402", "1학년", "전반", "편식 지도", "창체(자)", "5교시", "5교시", "채소와 친해지기"})
            End If
            Return rows
        End Function

        ' 로그인한 교사의 아이디·이름·구분을 정하고 편집 가능 여부를 정한다.
        Private Sub ResolveIdentity()
            Try
                ' If reading 학반아이디 throws, myId starts out empty.
                myId = 학반아이디
            Catch
                myId = ""
            End Try
            ' A non-empty EASYEDU_ASID environment variable overrides the id taken from 학반아이디.
            Dim env = Environment.GetEnvironmentVariable("EASYEDU_ASID")
            If Not String.IsNullOrEmpty(env) Then myId = env
            myName = AppSettings.gTeacher
            ' myId is made non-null and trimmed before it is used for the lookup and the prefix
            ' checks.
            If myId Is Nothing Then myId = ""
            myId = myId.Trim
            If myId <> "" Then
                Try
                    Dim row = EasyEduDb.Get학반ById(myId)
                    If row IsNot Nothing Then
                        ' The lookup sets myGubun and may replace myName with 교사명; if it fails,
                        ' the earlier values stay.
                        myGubun = row("구분").ToString
                        Dim nm = row("교사명").ToString
                        If nm <> "" Then myName = nm
                    End If
                Catch
                End Try
                ' An id starting with "비-" that is recorded as "담임" is treated as "비교과".
                If myGubun = "담임" AndAlso myId.StartsWith("비-") Then myGubun = "비교과"
            End If
            편집가능 = (myGubun = "비교과") OrElse AppSettings.Is비교과()
            ' An editable user whose id is empty or lacks the "비-" prefix gets "비-" plus the
            ' trimmed name, so a name of "보건" yields "비-보건", an id SeedRowsFor recognises.
            If 편집가능 AndAlso myName <> "" AndAlso (myId = "" OrElse Not myId.StartsWith("비-")) Then
                myId = "비-" & myName.Trim
            End If
        End Sub

    End Class
End Namespace
