' Loads the school-event records into the active sheet of SpreadGrid, colours each row, keeps the
' three 관련영역 columns and the start/end columns highlighted as cells change, and handles copy, cut
' and paste through the clipboard. LoadData reads the table through EasyEduDb and hands it to
' FillGridFromDataTable. It then runs the colouring passes, saves any values that were normalised,
' checks the date order, and optionally runs diagnostics chosen by the EASYEDU_RELHINT environment
' variable. Bulk writes raise the shared isLoading flag while they run and set isDirty afterwards.
' _relUnion caches the hint set, and _relLastBlock carries a remembered multi-cell selection from
' 블록기억갱신 to 관련영역변경처리; row 0 is treated as a header, so the passes start at row 1.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.Hangsa
Imports DevExpress.WindowsMailClient.Win.Utils


Namespace Forms

    Partial Public Class HangsaAllForm
        Inherits EduXtraForm

#Region "열 인덱스 상수 (v7 — 눈금 제거, 과목/영역 별도 열)"

#End Region

#Region "UI - 설계 파일 소유"

#End Region

#Region "관련영역 영역명 합집합 힌트 (v1.13.33 — 학사일정 §21 규칙)"

        ''' <summary>
        ''' Builds the set of accepted 관련영역 names once and then returns the cached set on later
        ''' calls. Each source is wrapped in its own Try, so a failing server or database only drops
        ''' that source's names, and the three fixed names are always added at the end, so the
        ''' result is never empty.
        ''' </summary>
        Private Function 관련영역합집합() As HashSet(Of String)
            If _relUnion IsNot Nothing Then Return _relUnion
            Dim s As New HashSet(Of String)
            ' 1순위: 서버에서 1~6학년 전부
            Try
                ' Each grade from 1 to 6 is fetched separately with its own Try, so a failure for
                ' one grade skips only that grade. Names are trimmed, and blank or missing "영역명"
                ' entries are left out.
                If EduApiClient.ServerReachable(5) Then
                    For g As Integer = 1 To 6
                        Try
                            Dim list As List(Of Dictionary(Of String, String)) = EasyEduWebApi.Load관련영역FromWeb(AppSettings.gCity, AppSettings.gSchool, CStr(g) & "학년")
                            For Each dr As Dictionary(Of String, String) In list
                                Dim nm As String = If(dr.ContainsKey("영역명"), dr("영역명").Trim(), "")
                                If nm <> "" Then s.Add(nm)
                            Next
                        Catch
                        End Try
                    Next
                End If
            Catch
            End Try
            ' 2순위: 폴백 — 로컬 SQLite (서버 도달 불가 시)
            Try
                ' This query runs whether or not the server answered, so local names are merged
                ' into any server names already in the set; the HashSet drops duplicates.
                Using myConnection = EasyEduDb.GetConnection()
                    Using cmd10 As New System.Data.SQLite.SQLiteCommand("SELECT DISTINCT 영역명 FROM 관련영역 WHERE 학년 BETWEEN 1 AND 6", myConnection)
                        Using myReader As System.Data.SQLite.SQLiteDataReader = cmd10.ExecuteReader()
                            While myReader.Read()
                                Dim nm As String = If(myReader.IsDBNull(0), "", myReader.GetValue(0).ToString().Trim())
                                If nm <> "" Then s.Add(nm)
                            End While
                        End Using
                    End Using
                End Using
            Catch
            End Try
            ' 3순위: 폴백 — AppSettings.gRelatedAreas
            If s.Count = 0 AndAlso AppSettings.gRelatedAreas.Count > 0 Then
                ' The settings list is consulted only when both the server and the database gave
                ' nothing; null entries become empty strings and are skipped.
                For Each a In AppSettings.gRelatedAreas
                    Dim tt As String = If(a, "").Trim()
                    If tt <> "" Then s.Add(tt)
                Next
            End If
            ' 4순위: 창체 영역명 기본 3종을 더해준다 (사용자 요청 — 창체 관련영역 항상 힌트 제공)
            s.Add("자율자치활동")
            ' These fixed names are added regardless of what the earlier sources returned.
            s.Add("동아리활동")
            s.Add("진로활동")
            ' Storing the set in _relUnion means later calls skip the server and database; every
            ' hint pass therefore uses the names found on the first call.
            _relUnion = s
            Return s
        End Function

        ''' <summary>
        ''' Colours each of the three 관련영역 cells in row r. A blank cell or a name found in the union
        ''' gets the row's date-group background and default text colour, and any other name gets
        ''' the fixed warning colours.
        ''' </summary>
        Private Sub Apply관련영역힌트(sv As SheetView, r As Integer)
            Dim union As HashSet(Of String) = 관련영역합집합()
            Dim relCols As Integer() = New Integer() {COL_REL1, COL_REL2, COL_REL3}
            For Each c In relCols
                Dim v As String = SafeGetText(sv, r, c)
                Dim vv As String = v.Trim()
                Dim isOk As Boolean '입력 없거나 합집합 포함 (기준 완화: 합집합만으로 최종판정)
                ' The match is exact after trimming the cell text, so a value that differs from a
                ' known name by one character is flagged.
                isOk = (vv = "") OrElse (union.Count = 0) OrElse union.Contains(vv)
                If isOk Then
                    '=== [관련영역 체크 ON시 그룹색] ===
                    '정상(합집합 포함·빈칸) ⇒ 행 날짜그룹색
                    sv.Cells(r, c).BackColor = 행날짜그룹색(sv, r)
                    sv.Cells(r, c).ForeColor = Color.Empty
                Else
                    '힌트: 경고색 (합집합 미포함, §21-1~4)
                    sv.Cells(r, c).BackColor = Color.FromArgb(255, 231, 196)
                    sv.Cells(r, c).ForeColor = Color.FromArgb(175, 90, 10)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Runs the hint pass over every data row of the active sheet; any exception stops the pass
        ''' silently, leaving the remaining rows uncoloured.
        ''' </summary>
        Private Sub Apply관련영역힌트전체()
            Try
                If SpreadGrid.Sheets.Count = 0 Then Return
                Dim sv As SheetView = SpreadGrid.ActiveSheet()
                For r As Integer = 1 To sv.RowCount - 1
                    Apply관련영역힌트(sv, r)
                Next
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Colours the start and end cells by how many periods the row spans. With no valid span,
        ''' both cells take the row's date-group colour.
        ''' </summary>
        Private Sub Apply시간수색(sv As SheetView, r As Integer)
            Dim sNum As Integer = ParseTimeNumber(SafeGetText(sv, r, COL_START))
            Dim [eNum] As Integer = ParseTimeNumber(SafeGetText(sv, r, COL_END))
            Dim timeColor As Color = 행날짜그룹색(sv, r)
            ' A span is only counted when the start is at least 1 and the end is not before it;
            ' ParseTimeNumber results outside that, such as an end earlier than the start, fall
            ' back to the row colour.
            If sNum >= 1 AndAlso [eNum] >= sNum Then
                ' The span is inclusive: a start of 2 and an end of 4 give 4 - 2 + 1 = 3, which
                ' picks the second shade. A span of 1 matches no case and keeps the row colour.
                Dim span As Integer = [eNum] - sNum + 1
                Select Case span
                    Case 2 : timeColor = Color.FromArgb(226, 242, 224)
                    Case 3 : timeColor = Color.FromArgb(196, 228, 196)
                    Case Is >= 4 : timeColor = Color.FromArgb(158, 208, 162)
                End Select
            End If
            ' Both cells always get the same colour so the pair reads as one block.
            sv.Cells(r, COL_START).BackColor = timeColor
            sv.Cells(r, COL_END).BackColor = timeColor
        End Sub

        ''' <summary>
        ''' Applies the period-span colouring to every data row; an exception ends the pass early
        ''' without a message.
        ''' </summary>
        Private Sub Apply시간수색전체()
            Try
                If SpreadGrid.Sheets.Count = 0 Then Return
                Dim sv As SheetView = SpreadGrid.ActiveSheet()
                For r As Integer = 1 To sv.RowCount - 1
                    Apply시간수색(sv, r)
                Next
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Remembers the current selection in _relLastBlock, but only when it covers more than one
        ''' cell and starts at or below row 1. This lets 관련영역변경처리 still find the block after the
        ''' selection has collapsed to the single cell being edited.
        ''' </summary>
        Private Sub 블록기억갱신()
            Try
                If SpreadGrid.Sheets.Count = 0 Then Return
                Dim sv As SheetView = SpreadGrid.ActiveSheet()
                Dim rng As CellRange = If(sv.SelectionCount > 0, sv.GetSelection(0), Nothing)
                ' A single-cell or header selection leaves any previously remembered block in
                ' place rather than clearing it.
                If rng IsNot Nothing AndAlso rng.Row >= 1 AndAlso rng.Column >= 0 AndAlso (rng.RowCount > 1 OrElse rng.ColumnCount > 1) Then
                    _relLastBlock = rng
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Returns the first row and the row count to act on, as (row, count).
        ''' </summary>
        Private Function 선택행범위(s As SheetView) As Tuple(Of Integer, Integer)
            Dim rng As CellRange = If(s.SelectionCount > 0, s.GetSelection(0), Nothing)
            ' A missing or single-cell selection falls back to the remembered block.
            If rng Is Nothing OrElse rng.RowCount * rng.ColumnCount <= 1 Then rng = _relLastBlock
            Dim ar As Integer = s.ActiveRowIndex
            ' The block is used only if the active row lies inside it. For example, a block at row
            ' 3 with 4 rows and the active row 5 gives (3, 4), trimmed so the count never runs
            ' past the last sheet row and is at least 1.
            If rng IsNot Nothing AndAlso rng.Row >= 1 AndAlso rng.RowCount >= 1 AndAlso ar >= rng.Row AndAlso ar < rng.Row + rng.RowCount Then
                Return Tuple.Create(rng.Row, Math.Max(1, Math.Min(rng.RowCount, s.RowCount - rng.Row)))
            End If
            ' Otherwise just the active row is used, pushed down to row 1 when the active row is
            ' the header.
            Return Tuple.Create(Math.Max(ar, 1), 1)
        End Function

        '=== [관련영역 복제-블록] ===
        '블록(리드 C7:C10 + 영역2·3 C8:E10) 위 영역값 변경 시 블록 전체 채움.
        Private Sub 관련영역변경처리(r As Integer, c As Integer)
            ' Copies the value just typed at (r, c) into every 관련영역 cell of the selected or
            ' remembered block, provided (r, c) lies inside that block.
            Try
                Dim sv As SheetView = SpreadGrid.ActiveSheet()
                Dim v As String = SafeGetText(sv, r, c).Trim()
                Dim rng As CellRange = If(sv.SelectionCount > 0, sv.GetSelection(0), Nothing)
                ' Uses the same fallback as 선택행범위, so an edit made after the block selection
                ' collapsed still reaches the remembered block.
                If rng Is Nothing OrElse rng.RowCount * rng.ColumnCount <= 1 Then rng = _relLastBlock
                ' The block must span more than one cell, start below the header, and contain the
                ' edited cell; otherwise only the edited row is re-hinted below.
                If rng IsNot Nothing AndAlso rng.Row >= 1 AndAlso rng.Column >= 0 _
                   AndAlso (rng.RowCount > 1 OrElse rng.ColumnCount > 1) _
                   AndAlso r >= rng.Row AndAlso r < rng.Row + rng.RowCount _
                   AndAlso c >= rng.Column AndAlso c < rng.Column + rng.ColumnCount Then
                    ' isLoading is raised for the duration of the fill, the same flag LoadData
                    ' holds while filling the grid.
                    isLoading = True
                    For rr = rng.Row To Math.Min(rng.Row + rng.RowCount - 1, sv.RowCount - 1)
                        For cc = rng.Column To rng.Column + rng.ColumnCount - 1
                            If Not (cc = COL_REL1 OrElse cc = COL_REL2 OrElse cc = COL_REL3) Then Continue For
                            ' The edited cell already holds the value, so it is skipped. Columns
                            ' in the block that are not one of the three 관련영역 columns are left
                            ' untouched.
                            If rr = r AndAlso cc = c Then Continue For 'start cell keep as user's final input
                            sv.Cells(rr, cc).Value = v
                        Next
                        Apply관련영역힌트(sv, rr)
                    Next
                    isLoading = False
                    isDirty = True
                    ' Clearing the remembered block makes the next fill depend on a fresh
                    ' selection rather than repeating into the old block.
                    _relLastBlock = Nothing  ' 블록 적용 완료, 다음 선택부터 기억 재시작
                End If
                ' The edited row is re-hinted in both paths, since it may lie outside any block.
                Apply관련영역힌트(sv, r)
            Catch
                ' Resets the flag so a failure mid-fill does not leave the grid stuck in loading
                ' mode.
                isLoading = False
            End Try
        End Sub

#End Region

#Region "데이터 로드 / 채우기"

        ''' <summary>
        ''' Fills the grid from the database and then applies, in this order, date colours, trailing
        ''' empty rows, 관련영역 hints, period-span colours and 약식맨윗줄. Later passes depend on cell
        ''' values written by FillGridFromDataTable. isLoading stays raised until the Finally block,
        ''' and the wait cursor is always restored there.
        ''' </summary>
        Private Sub LoadData()
            isLoading = True
            Cursor = Cursors.WaitCursor

            Try
                '=== v6: DB에서 로드 (엑셀 파싱단계 제거 - 끝) ===
                Dim dt As DataTable = Nothing
                Try
                    ' The database is initialised only on first use. A database error is passed to
                    ' the outer handler, which shows it to the user.
                    If EasyEduDb.DbPath = "" Then
                        EasyEduDb.Initialize(AppSettings.GetBasePath())
                    End If
                    dt = EasyEduDb.Get학교행사()
                Catch
                    Throw
                End Try

                ' An empty or missing table leaves the grid unfilled and only sets the info label.
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    FillGridFromDataTable(dt)
                    UpdateInfoLabel(dt.Rows.Count)
                Else
                    infoLabel.Text = "저장된 행사가 없습니다"
                End If
                ' isDirty is reset here; the date-order check further down may set it again.
                isDirty = False
                UpdateFooter()

                '=== 한번에 로딩 (휴일 캐시 + 행 색칠) ===
                LoadHolidayCache()
                ' Row date colours need the holiday cache, so LoadHolidayCache has to run before
                ' this loop.
                Dim sv = SpreadGrid.ActiveSheet()
                For r = 1 To sv.RowCount - 1
                    ApplyRowDateColor(sv, r)
                Next
                EnsureMinTrailingEmptyRows()
                Apply관련영역힌트전체()
                Apply시간수색전체()
                Apply약식맨윗줄()
                'v1.13.53: 로드 정리(옛 과목값 정규화·창체 자동 포함) 발생분 자동 저장
                If _normalizedOldSubj > 0 OrElse _legacyRelFixed > 0 Then
                    ' When loading normalised an old 적용과목 value or removed 관련영역 names, the same
                    ' corrections are applied to a fresh copy of the stored table and saved, so
                    ' the database matches the grid. Errors here are ignored and the grid stays as
                    ' loaded.
                    Try
                        ' The table is re-read rather than reused, and it is saved only when at
                        ' least one row actually changed.
                        Dim savedDt = EasyEduDb.Get학교행사()
                        Dim fixCount As Integer = 0
                        If savedDt IsNot Nothing Then
                            For Each dr As DataRow In savedDt.Rows
                                Dim curSubj As String = Convert.ToString(dr("적용과목")).Trim()
                                Dim newSubj As String = Normalize옛과목값(curSubj, Convert.ToString(dr("영역")).Trim())
                                If newSubj <> curSubj Then
                                    dr("적용과목") = newSubj
                                    fixCount += 1
                                End If
                                '=== [창체 후처리 – fix] ===
                                Dim rel = 관련영역창체이름빼기(Convert.ToString(dr("관련영역1")), Convert.ToString(dr("관련영역2")), Convert.ToString(dr("관련영역3")))
                                ' The three fields are compared after trimming, so a difference in
                                ' surrounding spaces alone does not count as a change.
                                If rel(0) <> Convert.ToString(dr("관련영역1")).Trim() OrElse rel(1) <> Convert.ToString(dr("관련영역2")).Trim() OrElse rel(2) <> Convert.ToString(dr("관련영역3")).Trim() Then
                                    dr("관련영역1") = rel(0)
                                    dr("관련영역2") = rel(1)
                                    dr("관련영역3") = rel(2)
                                    fixCount += 1
                                End If
                            Next
                            If fixCount > 0 Then EasyEduDb.Save학교행사(savedDt)
                        End If
                    Catch
                    End Try
                End If
                ' Both counters are reset whether or not the save succeeded, so the next load
                ' starts counting from zero.
                _normalizedOldSubj = 0
                _legacyRelFixed = 0

                '=== 날짜지연 전면+로드경고(v1.12.4) ===
                '로드경고 = 날짜순 뒤죽박죽 감지/보정.
                Try
                    ' Setting EASYEDU_TESTRUN to "1" skips both the date-order check and the
                    ' duplicate check.
                    If Environment.GetEnvironmentVariable("EASYEDU_TESTRUN") <> "1" Then
                        '=== 중복일자/월순환 진단 (v1.3.12) ====
                        Dim svD As SheetView = SpreadGrid.ActiveSheet()
                        ' The check walks the date column (column 1) from the top and stops at the
                        ' first row whose key is smaller than the previous one. Blank dates and
                        ' keys of 99999999 are skipped, so unparsed dates never trigger a sort.
                        Dim prevKey As Long = 0
                        Dim backwards As Boolean = False
                        For rr = 1 To svD.RowCount - 1
                            Dim dateStr As String = SafeGetText(svD, rr, 1)
                            If dateStr = "" Then Continue For
                            Dim ky As Long = TryParseDateKey(dateStr)
                            If ky = 99999999L Then Continue For
                            ' For example, keys in the order 5, 7, 6 stop at the third row, mark
                            ' the list as out of order, and lead to a full sort.
                            If ky < prevKey Then
                                backwards = True
                                Exit For
                            End If
                            prevKey = ky
                        Next
                        ' After sorting, each row's date colour, hints and span colours are
                        ' reapplied because the rows moved. isDirty is set so the sorted order
                        ' gets saved.
                        If backwards Then
                            SortDataRows()
                            For rr = 1 To SpreadGrid.ActiveSheet.RowCount - 1
                                ApplyRowDateColor(SpreadGrid.ActiveSheet, rr)
                                Apply관련영역힌트(SpreadGrid.ActiveSheet, rr)
                                Apply시간수색(SpreadGrid.ActiveSheet, rr)
                            Next
                            isDirty = True
                        End If

                        '=== 시간중복 전면 갱신 (v1.9.1) ====
                        If Not _시작검증했음 Then
                            ' The flag is set before the check, so the duplicate warning appears
                            ' at most once for this form even if LoadData runs again.
                            _시작검증했음 = True
                            'A 로드 직후 (3) 중복 한 번 체크 — 한 번뿐 (계속 갱신 금지)
                            Dim dupL = DupCheck.검사(SpreadGrid.ActiveSheet(), 1, 3, COL_START, COL_END, COL_SUBJECT, 1)
                            If dupL.Count > 0 Then
                                DupCheck.표시(SpreadGrid, dupL, 0, COL_SUBJECT, True)
                                EduMsg.Show(DupCheck.안내문(dupL), "행사 중복", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            End If
                        End If
                    End If
                Catch
                End Try

                '=== 관련영역 힌트 진단 (환경변수 EASYEDU_RELHINT 설정 시에만) ===
                Dim relMode As String = Environment.GetEnvironmentVariable("EASYEDU_RELHINT")
                ' Diagnostic modes "1" and "2" write a fixed test value into row 1's second 관련영역
                ' cell, re-hint it, and record the value, the union size and the resulting
                ' background in relhint060.log. The log goes to the current working directory and
                ' each write replaces the file.
                If relMode = "1" OrElse relMode = "2" Then
                    Try
                        Dim svD = SpreadGrid.ActiveSheet()
                        ' This writes real data into the first grid row, and the value is not
                        ' expected to be in the union.
                        svD.Cells(1, COL_REL2).Value = "교통안11"   '=== [관련영역 앞문자 구분] ===
                        Apply관련영역힌트(svD, 1)
                        System.IO.File.WriteAllText("relhint060.log", "값=" & SafeGetText(svD, 1, COL_REL2) & " | 합집합수=" & 관련영역합집합().Count & " | 배경=" & svD.Cells(1, COL_REL2).BackColor.ToString(), New System.Text.UTF8Encoding(True))
                    Catch ex As Exception
                        System.IO.File.WriteAllText("relhint060.log", ex.ToString(), New System.Text.UTF8Encoding(True))
                    End Try
                    ' Mode "2" also fills row 1's first 관련영역 cell two seconds later, using the
                    ' first name the union set enumerates.
                    If relMode = "2" Then
                        '화면에 관련영역 체크 상태로 로드되게 (진단용 임시, 열기 2초 뒤 기입)
                        Dim t As New System.Windows.Forms.Timer() With {.Interval = 2000}
                        '첫 관련영역 1개 추출
                        Dim firstRel As String = ""
                        ' HashSet enumeration order is not defined, so which name is "first" is
                        ' not fixed.
                        For Each a In 관련영역합집합()
                            firstRel = a
                            Exit For
                        Next
                        ' The timer stops and disposes itself on its first tick, so the handler
                        ' runs once. It does nothing if the grid has no sheets or the form is
                        ' hidden by then.
                        AddHandler t.Tick, Sub(sender, e)
                                               t.Stop()
                                               t.Dispose()
                                               If SpreadGrid Is Nothing OrElse SpreadGrid.Sheets.Count = 0 Then Return
                                               Try
                                                   If Not Me.Visible Then Return
                                                   Dim sheet = SpreadGrid.ActiveSheet()
                                                   sheet.Cells(1, COL_REL1).Value = firstRel
                                                   Apply관련영역힌트(sheet, 1)
                                               Catch
                                               End Try
                                           End Sub
                        t.Start()
                    End If
                End If

                ' Mode "4" logs row 1's start-cell background and the sheet's default background
                ' after two seconds.
                If relMode = "4" Then
                    '=== 행 배경 진단 (환경변수 EASYEDU_RELHINT=4 일 때만) ===
                    Dim diag60 As New System.Windows.Forms.Timer() With {.Interval = 2000}
                    AddHandler diag60.Tick, Sub(sender, e)
                                                diag60.Stop()
                                                diag60.Dispose()
                                                Try
                                                    If SpreadGrid Is Nothing OrElse SpreadGrid.Sheets.Count = 0 Then Return
                                                    Dim svD = SpreadGrid.ActiveSheet()
                                                    ' Only the first data row is logged: the handler
                                                    ' exits after one write.
                                                    For rr = 1 To svD.RowCount - 1
                                                        Dim st = svD.GetStyleInfo(rr, COL_START)
                                                        Dim logLine As String = "범위=" & rr & "~" & rr & "행" & " | Start배경=" & If(st Is Nothing, "null", st.BackColor.ToString()) &
                                                           " | DefInherit=" & svD.DefaultStyle.BackColor.ToString()
                                                        System.IO.File.WriteAllText("relhint060.log", logLine, New System.Text.UTF8Encoding(True))
                                                        Exit Sub
                                                    Next
                                                Catch ex As Exception
                                                    System.IO.File.WriteAllText("relhint060.log", ex.ToString(), New System.Text.UTF8Encoding(True))
                                                End Try
                                            End Sub
                    diag60.Start()
                End If

                ' Mode "3" writes three 관련영역 values into row 1 two seconds after loading and then
                ' re-hints that row.
                If relMode = "3" Then
                    '=== 로드 완료 직후 데이터 행에 관련영역 자동 기입 (진단용) ===
                    Dim t As New System.Windows.Forms.Timer() With {.Interval = 2000}
                    Dim firstRel As String = ""
                    '첫 관련영역 1개 추출
                    For Each a In 관련영역합집합()
                        firstRel = a
                        Exit For
                    Next
                    AddHandler t.Tick, Sub(sender, e)
                                           t.Stop()
                                           t.Dispose()
                                           If SpreadGrid Is Nothing OrElse SpreadGrid.Sheets.Count = 0 Then Return
                                           Try
                                               If Not Me.Visible Then Return
                                               Dim sheet = SpreadGrid.ActiveSheet()
                                               Dim rr As Integer = 1
                                               ' isLoading is raised around the three writes and
                                               ' lowered on failure as well, so the form is not
                                               ' left in loading mode.
                                               isLoading = True
                                               sheet.Cells(rr, COL_REL1).Value = firstRel
                                               sheet.Cells(rr, COL_REL2).Value = "창체자율"
                                               sheet.Cells(rr, COL_REL3).Value = "동아리활동"
                                               isLoading = False
                                               Apply관련영역힌트(sheet, rr)
                                           Catch
                                               isLoading = False
                                           End Try
                                       End Sub
                    t.Start()
                End If

            Catch ex As Exception
                ' Errors from the database initialisation or the load are shown to the user with
                ' their stack trace; the Finally block still resets the cursor and isLoading.
                EduMsg.Show("데이터 로드 오류: " & ex.Message & Environment.NewLine & ex.StackTrace, "오류",
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                Cursor = Cursors.Default
                isLoading = False
            End Try
        End Sub

        ''' <summary>
        ''' Writes each DataTable row into grid row i + 1, with row 0 as the header. Stored values
        ''' are adjusted on the way in: start and end periods go through OverlapGuard.교시꼴, 적용과목
        ''' through Normalize옛과목값, and the 관련영역 values through 관련영역창체이름빼기.
        ''' </summary>
        Private Sub FillGridFromDataTable(dt As DataTable)
            Dim sv = SpreadGrid.ActiveSheet()
            ' The sheet grows to hold every record plus the header and at least INITIAL_DATA_ROWS
            ' data rows; it is never shrunk here. For example, 40 records with a smaller
            ' INITIAL_DATA_ROWS need 41 rows.
            Dim needRows = 1 + Math.Max(dt.Rows.Count, INITIAL_DATA_ROWS)
            If sv.RowCount < needRows Then sv.RowCount = needRows

            For i = 0 To dt.Rows.Count - 1
                Dim dr = dt.Rows(i)
                Dim gridRow = 1 + i

                ' Column 0 holds a running number from 1, not a value from the database.
                sv.Cells(gridRow, 0).Value = i + 1
                sv.Cells(gridRow, 1).Value = SafeCol(dr, "날짜")
                sv.Cells(gridRow, 2).Value = SafeCol(dr, "요일")
                sv.Cells(gridRow, 3).Value = SafeCol(dr, "행사명")
                sv.Cells(gridRow, 4).Value = SafeCol(dr, "적용학년")
                ' These columns use the named constants, while the first five columns are
                ' addressed by fixed indexes 0 to 4.
                sv.Cells(gridRow, COL_START).Value = OverlapGuard.교시꼴(SafeCol(dr, "시작시간"))
                sv.Cells(gridRow, COL_END).Value = OverlapGuard.교시꼴(SafeCol(dr, "종료시간"))
                ' The area cell is set up from the normalised subject rather than the stored one.
                Dim subjVal As String = Normalize옛과목값(SafeCol(dr, "적용과목"), SafeCol(dr, "영역"))
                sv.Cells(gridRow, COL_SUBJECT).Value = subjVal
                sv.Cells(gridRow, COL_AREA).Value = SafeCol(dr, "영역")
                ApplyAreaCell(sv, gridRow, subjVal)
                sv.Cells(gridRow, COL_TOPIC).Value = SafeCol(dr, "학습주제")
                '=== [관련영역 중복 제거] 빈칸으로 ===
                Dim rel = 관련영역창체이름빼기(SafeCol(dr, "관련영역1"), SafeCol(dr, "관련영역2"), SafeCol(dr, "관련영역3"))
                ' Each 관련영역 column receives the corresponding element of the array returned by
                ' 관련영역창체이름빼기.
                sv.Cells(gridRow, COL_REL1).Value = rel(0)   'v9.2 영역1
                sv.Cells(gridRow, COL_REL2).Value = rel(1)   'v9.2 영역2
                sv.Cells(gridRow, COL_REL3).Value = rel(2)   'v9.2 영역3
                SetGradeCheck(sv, gridRow, COL_GRADE1, SafeCol(dr, "학년1"))
                SetGradeCheck(sv, gridRow, COL_GRADE2, SafeCol(dr, "학년2"))
                SetGradeCheck(sv, gridRow, COL_GRADE3, SafeCol(dr, "학년3"))
                SetGradeCheck(sv, gridRow, COL_GRADE4, SafeCol(dr, "학년4"))
                SetGradeCheck(sv, gridRow, COL_GRADE5, SafeCol(dr, "학년5"))
                SetGradeCheck(sv, gridRow, COL_GRADE6, SafeCol(dr, "학년6"))

                '=== v1.13.43: 적용학년 단일텍스트 → 체크셀 역변환 ===
                Dim anyChecked As Boolean = False
                ' Grade columns COL_GRADE1 to COL_GRADE6 stand for grades 1 to 6. When no 학년N field is "1"
                ' or "True", the checks are rebuilt from the 적용학년 text. This overwrites what
                ' SetGradeCheck set above.
                For g = 1 To 6
                    Dim gv = SafeCol(dr, "학년" & g)
                    If gv = "1" OrElse gv = "True" Then
                        anyChecked = True : Exit For
                    End If
                Next
                ' Only a row where no 학년N field reads "1" or "True" falls back to parsing the 적용학년
                ' text; a blank text leaves the checks as SetGradeCheck set them.
                If Not anyChecked Then
                    Dim gText = SafeCol(dr, "적용학년").Trim()
                    If gText <> "" Then
                        Dim gArr(5) As Boolean
                        GradeTextToChecks(gText, gArr)
                        For g = 0 To 5
                            ' The fallback writes directly to columns 5 through 10, one per grade.
                            sv.Cells(gridRow, 5 + g).Value = gArr(g)
                        Next
                    End If
                End If
                sv.Cells(gridRow, COL_DETAIL).Value = SafeCol(dr, "상세")
                sv.Cells(gridRow, COL_BIGO).Value = SafeCol(dr, "비고")
                sv.Cells(gridRow, COL_DEPT).Value = SafeCol(dr, "업무부서")
            Next

            ' Formatting is applied to every row, including the empty rows below the records, so
            ' leftover styling is reset as well.
            For r = 1 To sv.RowCount - 1
                ApplyRowFormatting(sv, r)
            Next

            ' Recomputes the value in the 시수 cell for each row after all cells are filled, since
            ' it reads other cells in the same row.
            For r = 1 To SpreadGrid.ActiveSheet().RowCount - 1
                UpdateSiSuCell(SpreadGrid.ActiveSheet(), r)
            Next

            '=== v1.10.2: 행 색상은 ApplyRowFormatting(sv, r) 딱 한 곳에서 전담 ===
        End Sub

        '=== v1.10.2: dead 함수 — 행색칠 ApplyRowFormatting으로 통합(잔존/수식/요일색 충돌 제거) ===
        Private Sub ApplyDayColors()
            ' Derives the weekday text in column 2 from the date in column 1 and colours the row's
            ' text from column 0 to COL_SISU: red for Sunday, blue for Saturday, black otherwise.
            Dim sv = SpreadGrid.ActiveSheet()
            For r = 1 To sv.RowCount - 1
                Dim dateVal = SafeGetText(sv, r, 1)
                ' Dates shorter than 10 characters are skipped without changing the row.
                If dateVal.Length < 10 Then Continue For
                Dim dt As DateTime
                ' Dots are turned into hyphens so a dotted date can be parsed by
                ' DateTime.TryParse.
                If Not DateTime.TryParse(dateVal.Replace(".", "-"), dt) Then Continue For
                Dim dayKr() As String = {"일", "월", "화", "수", "목", "금", "토"}
                ' DayOfWeek counts from Sunday as 0, which matches the order of the dayKr array.
                sv.Cells(r, 2).Value = dayKr(CInt(dt.DayOfWeek))
                If dt.DayOfWeek = DayOfWeek.Sunday Then
                    For c As Integer = 0 To COL_SISU : sv.Cells(r, c).ForeColor = Color.Red : Next
                ElseIf dt.DayOfWeek = DayOfWeek.Saturday Then
                    For c As Integer = 0 To COL_SISU : sv.Cells(r, c).ForeColor = Color.Blue : Next
                Else
                    For c As Integer = 0 To COL_SISU : sv.Cells(r, c).ForeColor = Color.Black : Next
                End If
            Next
        End Sub

#End Region

#Region "복사, 붙여넣기"

        ''' <summary>
        ''' Copies the selection, or just the active cell, to the clipboard as tab-separated text;
        ''' when cut is True, it also clears the copied cells and recolours the affected rows.
        ''' </summary>
        Private Sub CopyCells(cut As Boolean)
            Try
                Dim sv = SpreadGrid.ActiveSheet()
                Dim startRow As Integer, startCol As Integer, rowCount As Integer, colCount As Integer
                ' Only the first selection range is used; a second range is ignored.
                If sv.SelectionCount > 0 Then
                    Dim rng As CellRange = sv.GetSelection(0)
                    startRow = rng.Row
                    startCol = rng.Column
                    rowCount = rng.RowCount
                    colCount = rng.ColumnCount
                Else
                    startRow = sv.ActiveRowIndex
                    startCol = sv.ActiveColumnIndex
                    rowCount = 1
                    colCount = 1
                End If
                ' A range starting on the header row is refused entirely, so nothing is copied or
                ' cleared.
                If startRow < 1 OrElse startCol < 0 Then Return
                If rowCount < 1 Then rowCount = 1
                If colCount < 1 Then colCount = 1
                ' The end row and column are clipped to the sheet bounds.
                Dim endRow As Integer = Math.Min(startRow + rowCount - 1, sv.RowCount - 1)
                Dim endCol As Integer = Math.Min(startCol + colCount - 1, sv.ColumnCount - 1)

                ' Each row ends with CRLF, including the last, so the text always ends in a line
                ' break, which PasteCells skips.
                Dim sb As New System.Text.StringBuilder()
                For r As Integer = startRow To endRow
                    For c As Integer = startCol To endCol
                        sb.Append(If(sv.Cells(r, c).Text, ""))
                        If c < endCol Then sb.Append(vbTab)
                    Next
                    sb.Append(vbCrLf)
                Next
                Try
                    ' Clipboard errors are ignored; a cut still clears the cells even if the copy
                    ' failed.
                    Clipboard.SetText(sb.ToString())
                Catch
                End Try

                If cut Then
                    isLoading = True
                    Dim anyFixedCleared As Boolean = False
                    For r As Integer = startRow To endRow
                        For c As Integer = startCol To endCol
                            ' Column 0 (the running number) and locked cells are never cleared.
                            If c = 0 OrElse sv.Cells(r, c).Locked Then
                                Continue For
                            End If
                            sv.Cells(r, c).Value = Nothing
                            ' Clearing a date cell (column 1) triggers a calendar refresh and a
                            ' restripe of all rows afterwards.
                            If c = 1 Then anyFixedCleared = True
                        Next
                        ' Each cleared row gets its hints, span colours, 시수 cell and date colour
                        ' recomputed.
                        Apply관련영역힌트(sv, r)
                        Apply시간수색(sv, r)
                        UpdateSiSuCell(sv, r)
                        ApplyRowDateColor(sv, r)
                    Next
                    isLoading = False
                    isDirty = True
                    If anyFixedCleared Then
                        Try : RefreshCalendarEvents() : Catch : End Try
                        RestripeAllRows()
                    End If
                End If
            Catch
                ' Restores isLoading if anything fails partway through a cut.
                isLoading = False
            End Try
        End Sub

        ''' <summary>
        ''' Pastes tab-separated clipboard text starting at the active cell, one line per row and
        ''' one tab-separated field per column.
        ''' </summary>
        Private Sub PasteCells()
            Try
                Dim clipText As String = ""
                Try
                    clipText = Clipboard.GetText()
                Catch
                End Try
                ' An empty or unreadable clipboard does nothing.
                If clipText = "" Then Return

                Dim sv = SpreadGrid.ActiveSheet()
                ' The paste anchors on the active cell, not on the selection; a header-row anchor
                ' is refused.
                Dim startRow As Integer = sv.ActiveRowIndex
                Dim startCol As Integer = sv.ActiveColumnIndex
                If startRow < 1 OrElse startCol < 0 Then Return

                ' CRLF and lone CR are both turned into LF before splitting, so text from Windows
                ' or other sources splits into the same lines.
                Dim lines() As String = clipText.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(vbLf)
                isLoading = True
                Dim anyFixedCleared As Boolean = False
                Dim r As Integer = startRow
                For lineIdx As Integer = 0 To lines.Length - 1
                    ' Only an empty final line is dropped. For example,
                    ' "a<TAB>b<CRLF>c<TAB>d<CRLF>" gives three lines, and only the trailing empty
                    ' one is skipped, pasting a 2-by-2 block.
                    If lines(lineIdx) = "" AndAlso lineIdx = lines.Length - 1 Then Continue For
                    ' Rows and columns past the sheet's end are dropped, and the sheet is not
                    ' grown.
                    If r > sv.RowCount - 1 Then Exit For
                    Dim cells() As String = lines(lineIdx).Split(vbTab)
                    Dim c As Integer = startCol
                    For Each cellVal In cells
                        If c > sv.ColumnCount - 1 Then Exit For
                        ' Column 0 and locked cells keep their values, but the column counter
                        ' still advances, so the following fields stay aligned with their columns.
                        If c <> 0 AndAlso Not sv.Cells(r, c).Locked Then
                            sv.Cells(r, c).Value = cellVal
                            If c = 1 Then anyFixedCleared = True
                        End If
                        ' The counter moves on even for skipped cells.
                        c += 1
                    Next
                    ' Each pasted row gets the same recalculation as in CopyCells, even when every
                    ' cell in it was skipped.
                    Apply관련영역힌트(sv, r)
                    Apply시간수색(sv, r)
                    UpdateSiSuCell(sv, r)
                    ApplyRowDateColor(sv, r)
                    r += 1
                Next
                isLoading = False
                isDirty = True
                ' A pasted date (column 1) refreshes the calendar and restripes all rows, the same
                ' as a cut that clears a date.
                If anyFixedCleared Then
                    Try : RefreshCalendarEvents() : Catch : End Try
                    RestripeAllRows()
                End If
            Catch
                isLoading = False
            End Try
        End Sub

#End Region

    End Class

End Namespace
