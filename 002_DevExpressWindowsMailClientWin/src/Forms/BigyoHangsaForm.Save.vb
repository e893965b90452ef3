' Saves, shares, restores and exports this user's rows of the non-curricular event log held in the
' Spread grid. Edits flow through OnGridChange and OnCellDoubleClick, which fill in the owner,
' derive the weekday and hours, and clear values that don't fit the chosen grade. OnSave and
' OnShareLive lead to DoSave, which builds a DataTable of rows owned by myId, overwrites the local
' DB first and only then pushes the shareable subset through SaveToWeb (server API, else a direct
' MariaDB fallback). The methods share 편집가능, currentFilter, myId, myName, isLoading and allRows,
' and every write path requires currentFilter to equal myId.
Imports FarPoint.Win.Spread
Imports System.IO
Imports System.Text.RegularExpressions

Namespace Forms
Partial Public Class BigyoHangsaForm
    Inherits EduXtraForm

    '===================================================================
    '   비교과 행사 일지
    '
    '   열: 2 날짜 3 요일 4 담당(ID) 5 대상학년 6 대상반 7 행사명 8 적용과목
    '       9 시작시간 10 종료시간 11 학습주제 12~14 관련영역 15 시수 16 비고 17 담당자명
    '===================================================================

    Private Const CreateSql As String =
        "CREATE TABLE IF NOT EXISTS TB_HangsaBigyo (" &
        "xNum INT, xSido VARCHAR(60), xSchool VARCHAR(100), " &
        "xYear VARCHAR(10), xClassId VARCHAR(60), " &
        "x1 VARCHAR(20), x2 VARCHAR(40), x3 VARCHAR(10), " &
        "x4 VARCHAR(10), x5 VARCHAR(20), x6 VARCHAR(255), " &
        "x7 VARCHAR(20), x8 VARCHAR(20), x9 TEXT, " &
        "x10 VARCHAR(60), x11 VARCHAR(60), x12 VARCHAR(60), " &
        "x13 VARCHAR(20), x14 TEXT, x15 VARCHAR(60), " &
        "x16 VARCHAR(40))"
    ' ▶ 적용과목 칸 추가. 예전 테이블엔 없어도 됨(서버에서 오류 없이 넘어감).

    '○ 되살리기 — 직전 지우기 전 상태로 되돌림(지우기 전체번호 스냅샷).
    Private Sub OnUndoDelete()
        If 편집가능 = False Then Exit Sub
        ' The undo key is "비교과행사_" plus myId with 0; the highest stored number is the latest
        ' snapshot, and a value of zero or less means nothing was stored.
        Dim undoNum As Integer = Data.EasyEduDb.Get되살리기최대번호("비교과행사_" & myId, 0)
        If undoNum <= 0 Then
            Notify("되살릴 것이 없습니다.", "되살리기") : Exit Sub
        End If
        ' An empty snapshot string is treated the same as having no snapshot.
        Dim snap As String = Data.EasyEduDb.Get되살리기("비교과행사_" & myId, 0, undoNum)
        If snap = "" Then Notify("되살릴 것이 없습니다.", "되살리기") : Exit Sub
        If Utils.EduMsg.Show("지우기 전 상태로 되돌립니다. 지금 화면의 내 행은 사라집니다." & vbCrLf &
                          "계속할까요?", "되살리기",
                          MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub
        Try
            ' Matching rows are collected first and removed afterwards, because removing rows
            ' while enumerating allRows.Rows would break the For Each.
            Dim dels As New List(Of DataRow)
            For Each r As DataRow In allRows.Rows
                If r("OWNER").ToString() = myId Then dels.Add(r)
            Next
            ' Only rows whose OWNER is myId are dropped, so other teachers' rows stay in memory
            ' untouched.
            For Each d As DataRow In dels : allRows.Rows.Remove(d) : Next
            ' Each match is one {...} object; quoted strings with backslash escapes are consumed
            ' whole, so a } inside a value such as {"7":"a}b"} does not end the object early.
            For Each om As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(snap, "\{(?:[^}""]|""(?:[^""\\]|\\.)*"")*\}")
                ' Snapshot keys are grid column numbers. The owner id (4) and name (17) are not
                ' read back and are replaced by the current user.
                Dim nr As DataRow = allRows.NewRow()
                nr("OWNER") = myId : nr("DAMDANG") = myName
                nr("DATE") = SnapField(om.Value, 2) : nr("DAY") = SnapField(om.Value, 3)
                nr("GRADE") = SnapField(om.Value, 5) : nr("BAN") = SnapField(om.Value, 6)
                nr("EVENT") = SnapField(om.Value, 7) : nr("SUBJECT") = SnapField(om.Value, 8)
                nr("START") = SnapField(om.Value, 9) : nr("END") = SnapField(om.Value, COL_END)
                nr("TOPIC") = SnapField(om.Value, COL_TOPIC) : nr("REL1") = SnapField(om.Value, COL_REL1)
                nr("REL2") = SnapField(om.Value, COL_REL2) : nr("REL3") = SnapField(om.Value, COL_REL3)
                nr("SISU") = SnapField(om.Value, COL_SISU) : nr("BIGO") = SnapField(om.Value, COL_BIGO)
                allRows.Rows.Add(nr)
            Next
            ' Nothing is persisted here; the restored rows exist only in allRows and the grid
            ' until the user saves.
            FillGrid(currentFilter)
            RenumberAndLock() : UpdateInfo()
            Notify("되돌렸습니다. 확인 후 [저장]하세요.", "되살리기")
        Catch ex As Exception
            Notify("되살리기 오류: " & ex.Message, "되살리기")
        End Try
    End Sub

    '○ 되살리기용 — 스냅샷({각}) 한 묶음에서 열 번호(col) 값만 — " 를 \" 로, \ 를 \\ 로
    '  저장해 둔 걸 되돌림. 정규식으로 — 반복문(IndexOf) 없이 한 번에.
    Private Shared Function SnapField(ByVal obj As String, ByVal col As Integer) As String
        ' The key is matched with its surrounding quotes, so col 7 matches "7":"..." but not
        ' "17":"...". Group 1 captures the still-escaped value.
        Dim m As Match = Regex.Match(obj, """" & col & """:""((?:[^""\\]|\\.)*)""")
        ' A column missing from the object yields an empty string rather than an error.
        If Not m.Success Then Return ""
        ' Undoes the snapshot escaping: a\"b becomes a"b, and c\\d becomes c\d.
        Return m.Groups(1).Value.Replace("\""", """").Replace("\\", "\")
    End Function

    Private Sub OnCellDoubleClick(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.CellClickEventArgs)
        ' Row 0 is never edited; data rows start at 1, as in DoSave's loops.
        If e.Row < 1 Then Exit Sub
        '○ 내 비교과행사가 아닌 행은 수정 불가(빈 행·본인 행만 편집)
        If 편집가능 = False OrElse currentFilter <> myId Then Notify("다른 선생님의 비교과 자료는 조회만 가능합니다." & vbCrLf & "상단에서 내 이름을 선택하면 내 자료를 편집할 수 있습니다.", "조회 전용") : Exit Sub
        ' Only the date column opens the picker.
        If e.Column <> 2 Then Exit Sub
        Dim s As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet
        Dim damClick As String = CellText(s, e.Row, 4)
        ' Even in my own view, a row stamped with another id in column 4 stays read-only.
        If damClick <> "" AndAlso damClick <> myId Then Notify("다른 선생님의 행은 조회만 가능합니다.", "조회 전용") : Exit Sub
        Dim baseDate As DateTime = DateTime.Today
        ' An 8-character NormDate result is read as yyyyMMdd. An impossible date such as 20240230
        ' throws inside the Try and leaves today as the picker's start.
        Dim curStr As String = NormDate(CellText(s, e.Row, 2))
        If curStr.Length = 8 Then
            Try
                baseDate = New DateTime(CInt(curStr.Substring(0, 4)),
                                        CInt(curStr.Substring(4, 2)),
                                        CInt(curStr.Substring(6, 2)))
            Catch
            End Try
        End If

        ' No value means the picker was cancelled, and the cell is left unchanged.
        Dim newDate As DateTime? = PickDate(baseDate)
        If Not newDate.HasValue Then Exit Sub
        s.Cells(e.Row, 2).Value = newDate.Value.ToString("yyyy.MM.dd")
        s.Cells(e.Row, 3).Value = WeekdayKor(newDate.Value)
        ' Picking a date on an empty row claims it for the current user.
        If CellText(s, e.Row, 4) = "" Then
            s.Cells(e.Row, 4).Value = myId
            s.Cells(e.Row, COL_DAMDANG).Value = myName
        End If
    End Sub

    Private Sub OnGridChange(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.ChangeEventArgs)
        ' isLoading suppresses all handling during grid fills and during this handler's own
        ' clearing of the subject cell.
        If isLoading Then Exit Sub
        If e.Row < 1 Then Exit Sub
        Dim s As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet

        '○ 공유 표시(텍스트+색) 갱신.
        If 편집가능 Then
            ' Tint failures are ignored so the badge is still recomputed.
            Try : TintShareSeq(s, e.Row) : Catch : End Try
            RecomputeBadge()
        End If

        ' Any edit to an ownerless row stamps it with myId and myName; this happens only while
        ' 편집가능 is set.
        If CellText(s, e.Row, 4) = "" AndAlso 편집가능 Then
            s.Cells(e.Row, 4).Value = myId
            s.Cells(e.Row, COL_DAMDANG).Value = myName
        End If

        ' A date that doesn't parse leaves the weekday cell as it was.
        If e.Column = 2 Then
            Dim ns As String = NormDate(CellText(s, e.Row, 2))
            If ns.Length = 8 Then
                Try
                    Dim d As New DateTime(CInt(ns.Substring(0, 4)),
                                          CInt(ns.Substring(4, 2)),
                                          CInt(ns.Substring(6, 2)))
                    s.Cells(e.Row, 3).Value = WeekdayKor(d)
                Catch
                End Try
            End If
        ElseIf e.Column = 5 Then
            ' 행사일은 변함이 없이 학년만 바뀌면 시작시간/종료시간은 건드리지 않는다.
            Dim g As Integer = GradeInt(CellText(s, e.Row, 5))
            ' Changing the grade rebuilds the class and subject drop-downs for grade g before the
            ' current values are checked against them.
            Apply반Combo(s, e.Row, g)
            Apply과목Combo(s, e.Row, g, "")
            '○ 적용과목 정합성 — 행에 적힌 과목(수동·콤보·이전값)이 새 학년 목록에 없으면 지운다.
            Dim cur과목 As String = CellText(s, e.Row, 8)
            If cur과목 <> "" AndAlso Array.IndexOf(과목목록(g), cur과목) < 0 Then s.Cells(e.Row, 8).Value = ""
            ' 대상반이 새 학년의 반 목록에 없으면 지운다.
            Dim curBan As String = CellText(s, e.Row, 6)
            ' "전반" is always kept. Any other class is cleared only when the grade is known in
            ' classByGrade and its list lacks that class.
            If curBan <> "" AndAlso curBan <> "전반" AndAlso g >= 1 AndAlso
               classByGrade.ContainsKey(g) AndAlso Not classByGrade(g).Contains(curBan) Then
                s.Cells(e.Row, 6).Value = ""
            End If
        ElseIf e.Column = 8 Then
            ' 수동 입력 교차검증 — 적용과목은 콤보 밖 값이면 즉시 지우고 1회 경고.
            Dim g As Integer = GradeInt(CellText(s, e.Row, 5))
            Dim v As String = CellText(s, e.Row, 8).Trim()
            ' Validation runs only once a grade of 1 or more is set, so a subject typed before
            ' choosing a grade is kept.
            If g >= 1 AndAlso v <> "" AndAlso Array.IndexOf(과목목록(g), v) < 0 Then
                ' The previous isLoading value is saved and set to True, so any change event
                ' raised by clearing the cell exits at the guard; Finally restores it even on
                ' error.
                Dim once As Boolean = isLoading
                isLoading = True
                Try : s.Cells(e.Row, 8).Value = ""
                Finally : isLoading = once : End Try
                Notify("'" & v & "'은(는) " & g & "학년에 없는 과목입니다. 그 학년 과목만 넣을 수 있습니다.", "적용과목 확인")
            End If
        ElseIf e.Column = 9 OrElse e.Column = COL_END Then
            ' 수동 입력 정규화 — "1교시(08:30)"는 "1"로, 종료는 시작 이후로
            If e.Column = 9 Then TrimEndCombo(s, e.Row)
            NormalizeStartEnd(s, e.Row)
            UpdateSiSu(s, e.Row)
        End If

        ' 중복 표시(⚠)는 날짜·학반·시작시간(그리고 종료시간) 변경 시 실시간 갱신.
        If e.Column = 2 OrElse e.Column = 5 OrElse e.Column = 6 OrElse e.Column = 9 OrElse e.Column = COL_END Then
            Try
                ' BeginInvoke runs the duplicate hint after the current change event finishes.
                ' Before the window handle exists it is called directly.
                If Me.IsHandleCreated Then Me.BeginInvoke(New Action(AddressOf Apply중복힌트)) Else Apply중복힌트()
            Catch
            End Try
        End If
    End Sub

    ' 시작/종료 시간으로 시수 자동 계산. 시작이 비면 시수 비움.
    Private Sub UpdateSiSu(ByVal s As FarPoint.Win.Spread.SheetView, ByVal r As Integer)
        Try
            ' Hours are end minus start plus one: start 2 and end 4 give "3시간". A missing or
            ' earlier end is raised to the start, giving "1시간".
            Dim st As Integer = ParsePeriod(CellText(s, r, 9))
            Dim en As Integer = ParsePeriod(CellText(s, r, COL_END))
            Dim txt As String = ""
            ' A start below 1 leaves the hours cell empty.
            If st >= 1 Then
                If en < st Then en = st
                txt = (en - st + 1) & "시간"
            End If
            s.Cells(r, COL_SISU).Value = txt
        Catch
        End Try
    End Sub


    Private Sub OnHwp(ByVal sender As Object, ByVal e As EventArgs)
        ExportToHwp(False)
    End Sub

    ''' <summary>
    ''' Outside test mode, a non-empty preview opens OutputPreviewForm with export callbacks and
    ''' returns. The exporter runs directly only in autoTest or when the preview HTML is empty.
    ''' </summary>
    Private Sub ExportToHwp(ByVal autoTest As Boolean)
        Try
            Dim bp As String = AppSettings.GetBasePath()
            Dim exporter As Modules.Bigyo.BigyoHwpExporter
            If Not autoTest Then
                Dim bpv As String = BuildBigyoPreview()
                If bpv <> "" Then
                    Dim pf As New OutputPreviewForm()
                    pf.Setup(AppSettings.gYear & "학년도 비교과 행사", bpv, "")
                    pf.DocKind = "bigyo" : pf.DocGrade = 0 : pf.DocBan = 0
                    Dim ctx As New ExportContext With {.OutputFolder = bp, .Form = Me}
                    ' The preview form's buttons call back into ExportContext, which carries the
                    ' output folder and this form.
                    pf.MakeHwp = AddressOf ctx.ExportHwp
                    pf.MakeDocx = AddressOf ctx.ExportAndConvert
                    pf.Show(Me) : Exit Sub
                End If
            End If
            exporter = New Modules.Bigyo.BigyoHwpExporter(bp, AppSettings.gYear, FixSchool(AppSettings.gSchool), Spread)
            exporter.AutoTestMode = autoTest
            exporter.Export()
        Catch ex As Exception
            ' In autoTest mode errors are silent so the test run can close the window.
            If Not autoTest Then Utils.EduMsg.Show("한글 변환 시작 오류:" & vbCrLf & ex.Message, "비교과 행사 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Function BuildBigyoPreview() As String
        Try
            ' Returning "" (no sheet, or any exception) makes ExportToHwp skip the preview and
            ' export directly.
            If Spread Is Nothing OrElse Spread.Sheets.Count = 0 Then Return ""
            ' The preview is written to a fixed temp file under the base path, overwriting the
            ' previous preview.
            Dim outFile As String = Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp", "비교과행사미리보기.html")
            Return Modules.Output.SpreadHtmlBuilder.Build(Spread.ActiveSheet, AppSettings.gYear & "학년도 비교과 행사", If(AppSettings.gSchool, ""), outFile, "", "", False)
        Catch
            Return ""
        End Try
    End Function
    ' AI점검용 — OutputPreviewForm 점검 호출(BuildBigyoPreview가 Private이라 노출).
    Friend Function BuildPreviewForVerify() As String
        Return BuildBigyoPreview()
    End Function

    ' AI 점검 — 한글 파일 생성(검증 끄고) 후 창 닫기.
    Public Sub RunHwpTest()
        ' Both steps swallow errors, so the window closes even if the export fails.
        Try : ExportToHwp(True) : Catch : End Try
        Try : Me.Close() : Catch : End Try
    End Sub

    Private Sub OnSave()
        If 편집가능 = False Then Exit Sub
        '○ 본인 것을 보고 있을 때만 저장 — 콤보가 '담당자(전체)'면 저장 안 함(다른 선생님 행 보호)
        If currentFilter <> myId Then Notify("본인 것을 보고 있을 때만 저장할 수 있습니다." & vbCrLf & "위에서 본인 이름으로 바꿔 저장하세요.", "저장 불가") : Exit Sub
        '○ 대상학년에 없는 과목(빨간 칸) 있으면 저장 불가 — 항상 1차(허술한 값은 막는다)
        Dim bad As List(Of String) = 없는과목줄()
        ' Checks run in a fixed order: invalid subjects and self-conflicts block outright, while
        ' conflicts with others and event-date overlaps only ask for confirmation.
        If bad.Count > 0 Then
            Utils.EduMsg.Show("대상학년에 없는 과목이 있어 저장할 수 없습니다 — 빨간 칸을 고쳐 주세요." & vbCrLf & String.Join(vbCrLf, bad), "적용과목 확인", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        ' 시간(교시) 겹침 검사
        Dim selfConf As New List(Of String)
        Dim otherConf As New List(Of String)
        시간중복줄(selfConf, otherConf, Nothing)
        '1) 본인 것끼리 같은 학반·같은 교시 겹침 → 저장 거부
        If selfConf.Count > 0 Then
            Utils.EduMsg.Show("같은 학반·교시에 겹침이 있어 저장할 수 없습니다 — 빨간 칸을 고쳐 주세요." & vbCrLf & String.Join(vbCrLf, selfConf), "시간 겹침", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        '2) 다른 선생님하고 겹침 → 경고+확인
        If otherConf.Count > 0 Then
            If Utils.EduMsg.Show("다른 선생님 비교과와 겹칩니다. 저장할까요?" & vbCrLf & String.Join(vbCrLf, otherConf), "시간 겹침", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then Exit Sub
        End If
        ' 행사일과 다른 행사시간 겹침 경고(선택) — 예: 행사일 7/7, 행사시간 7/2~7/15.
        Dim dateConf As List(Of String) = 행사일겹침줄()
        If dateConf.Count > 0 Then
            If Utils.EduMsg.Show("행사일과 겹치는 시간이 있습니다. 저장할까요?" & vbCrLf & String.Join(vbCrLf, dateConf), "행사일 겹침", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then Exit Sub
        End If
        If Utils.EduMsg.Show("내 비교과 행사를 해당 학반에 공유 저장합니다(담임·전담교사 및 해당 학반 연간시간표에 표시)." & vbCrLf & "공유 저장할까요?", "학반에 공유저장", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub
        ' This path always pushes to the web as well.
        DoSave(True)
    End Sub

    ' ○ 학교 전체 실시간 반영 — 내용 확인 창에서 '실시간 적용' 누른 뒤(한 번 더 안 묻는다).
    ' 비번은 ShareGuard가 묻고, OK면 저장(DoSave) 후 반영.
    Private Sub OnShareLive()
        If 편집가능 = False Then Exit Sub
        Dim body As String = "· 지금 화면의 내 비교과행사를 먼저 저장합니다." & vbCrLf &
                             "· 저장한 내용을 학교 전체에 곧바로(실시간) 반영합니다." & vbCrLf &
                             "· 우리 학교 담임 선생님들의 연간시간표에 이 비교과 시간이 자동으로 표시됩니다." & vbCrLf &
                             "· 누가·언제·어디서(IP) 반영했는지 기록이 남습니다."
        ' Unlike OnSave, this path shows none of the subject or time-conflict dialogs; DoSave's
        ' CheckOverlaps is its only validation.
        If Not RealtimeConfirmForm.Ask("학교 전체 실시간 반영", "내 비교과행사를 학교 전체에 실시간으로 반영할까요?", body, "실시간 적용", Me) Then Exit Sub
        '○ 비번 확인(블로킹). OK면 바로 저장→반영까지 진행.
        If Not Services.ShareGuard.VerifyMyPassword("비교과행사 학교 전체 실시간 반영") Then Exit Sub
        DoSave(True)
    End Sub

    ' pushWeb=False 면 로컬만 저장, True면 로컬+웹.
    Private Sub DoSave(ByVal pushWeb As Boolean)
        ' The guards are repeated because OnShareLive reaches DoSave without going through OnSave.
        If 편집가능 = False Then Exit Sub
        '○ 본인 것을 보고 있을 때만 저장 — 콤보가 '담당자(전체)'면 다른 선생님 행을 덮어써서 지워지는 걸 막는다
        If currentFilter <> myId Then Notify("본인 것을 보고 있을 때만 저장할 수 있습니다." & vbCrLf & "위 콤보에서 본인 이름으로 바꾼 뒤 저장하세요.", "저장 불가") : Exit Sub
        Dim s As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet

        For r = 1 To s.RowCount - 1
            ' Rows with an event name or date but no owner are stamped now, so the myId filter in
            ' the next loop includes them.
            If (CellText(s, r, 7) <> "" OrElse CellText(s, r, 2) <> "") AndAlso CellText(s, r, 4) = "" Then
                s.Cells(r, 4).Value = myId
                s.Cells(r, COL_DAMDANG).Value = myName
            End If
        Next

        ' If the overlap check fails, nothing is written, locally or remotely.
        If Not CheckOverlaps() Then Exit Sub

        ' SaveToWeb reads the rows by these column names, so renaming one here requires the same
        ' change there.
        Dim cols() As String = {"담당", "순번", "날짜", "요일", "대상학년", "대상반",
                                "행사명", "적용과목", "시작시간",
                                "종료시간", "학습주제", "관련영역1", "관련영역2",
                                "관련영역3", "시수", "비고"}
        Dim dt As New DataTable
        For Each c In cols : dt.Columns.Add(c) : Next
        '○ 학반 공유용 — 담임·해당 학반에 보여줄 행(공유 필수 칸이 다 있는 행)만 모은다.
        Dim shareDt As DataTable = dt.Clone()
        Dim skipShare As Integer = 0
        Dim outSeq As Integer = 0

        ' outSeq numbers the saved rows 1..n with no gaps. Grid rows 1 (mine), 2 (another's) and 3
        ' (mine) are saved as 순번 1 and 2.
        For r = 1 To s.RowCount - 1
            '○ 내 행(담당=나)만 — 다른 선생님 행은 건드리지 않음.
            If CellText(s, r, 4) <> myId Then Continue For
            If CellText(s, r, 7) = "" AndAlso CellText(s, r, 2) = "" Then Continue For
            ' Start and end are normalized before being read, so values never edited in this
            ' session are saved normalized too.
            NormalizeStartEnd(s, r)
            outSeq += 1
            Dim nr As DataRow = dt.NewRow()
            nr("담당") = myName
            nr("순번") = outSeq
            nr("날짜") = CellText(s, r, 2)
            nr("요일") = CellText(s, r, 3)
            ' Grade and class are stored as integer strings from GradeInt and BanInt, not as the
            ' displayed text.
            nr("대상학년") = GradeInt(CellText(s, r, 5)).ToString()
            nr("대상반") = BanInt(CellText(s, r, 6)).ToString()
            nr("행사명") = CellText(s, r, 7)
            nr("적용과목") = CellText(s, r, 8)
            nr("시작시간") = CellText(s, r, 9)
            nr("종료시간") = CellText(s, r, COL_END)
            nr("학습주제") = CellText(s, r, COL_TOPIC)
            nr("관련영역1") = CellText(s, r, COL_REL1)
            nr("관련영역2") = CellText(s, r, COL_REL2)
            nr("관련영역3") = CellText(s, r, COL_REL3)
            nr("시수") = CellText(s, r, COL_SISU)
            nr("비고") = CellText(s, r, COL_BIGO)
            dt.Rows.Add(nr)
            ' 담임에게 공유할 조건: 날짜·학반·행사명·과목·시작시간이 다 채워진 행만 — 빠지면 학반에 공유하지 않음.
            If HasShareRequired(s, r) Then shareDt.ImportRow(nr) Else skipShare += 1
        Next

        ' ※ 원칙 — 화면(메모리)에서는 절대 안 지운다(복구 가능). 오직 [저장]일 때만
        '   "먼저 로컬 DB 덮어쓰기 성공 → 그다음 웹 업로드"를 한다. 내 비교과(OWNER=나)만 DB에서
        '   지우고, 내 칸을 비워 보인 빈 행은 DB에 안 쌓인다. 다른 담임 행(OWNER=다른 담임)은 보존.
        Try
            ' The local DB is initialized lazily on first save.
            If Data.EasyEduDb.DbPath = "" Then Data.EasyEduDb.Initialize(AppSettings.GetBasePath())
            ' Local failure exits before the web push, so the server is never updated ahead of the
            ' local copy.
            Data.EasyEduDb.Save비교과행사(myId, dt)
        Catch ex As Exception
            Notify("로컬 저장 실패: " & ex.Message, "오류")
            Exit Sub
        End Try

        If pushWeb Then
            ' Only shareDt reaches the web, not the full dt.
            Dim webResult As String = SaveToWeb(shareDt)
            ' ○ 공유 감사 로그.
            Try : Services.EasyEduWebApi.WriteShareAudit("bigyo", "school", 0, Services.ServerApiClient.GetMyPublicIp()) : Catch : End Try
            ' ○ 같은 PC의 올해 시간표 갱신.
            Try : Data.EasyEduDb.Raise비교과Changed() : Catch : End Try
            Dim msg As String = shareDt.Rows.Count & "건을 해당 학반에 공유 저장했습니다." & vbCrLf &
                                 webResult & vbCrLf & "담임·전담교사 및 해당 학반 연간시간표에 표시됩니다."
            If skipShare > 0 Then msg &= vbCrLf & "(날짜·학반·행사명·과목·시작시간이 빠진 " & skipShare & "건은 공유에서 제외)"
            Notify(msg, "학반에 공유저장")
        Else
            ' With pushWeb False, the message reports the local row count and the grid is not
            ' reloaded.
            Notify(dt.Rows.Count & "건 저장 완료. (학교 공유는 '학교 전체 실시간 반영')", "저장")
        End If
        ' 저장 후 DB에서 다시 불러온다 — DB에 방금 저장했으니 불러온 게 올바른 거울
        If pushWeb Then
            ' Reloading from the just-written DB replaces the grid contents; the dirty flag is
            ' cleared only on this path.
            LoadData()
            SetDirty(False)
        End If
    End Sub
    Private Function SaveToWeb(ByVal dt As DataTable) As String
        Dim city As String = AppSettings.gCity
        Dim school As String = FixSchool(AppSettings.gSchool)
        Dim year As String = AppSettings.gYear

        ' A school name of just "초등학교" counts as missing school information.
        If city = "" OrElse school = "" OrElse school = "초등학교" Then
            Return "웹 스킵(학교정보 없음)"
        End If

        '○ 1단계: 서버 API 우선.
        If Services.EduApiClient.UseServerApi() Then
            Dim webRows As New List(Of Dictionary(Of String, String))
            For Each dr As DataRow In dt.Rows
                Dim row As New Dictionary(Of String, String)
                row("x1") = dr("순번").ToString() : row("x2") = dr("날짜").ToString()
                row("x3") = dr("요일").ToString() : row("x4") = dr("대상학년").ToString()
                row("x5") = dr("대상반").ToString() : row("x6") = dr("행사명").ToString()
                row("x7") = dr("시작시간").ToString() : row("x8") = dr("종료시간").ToString()
                row("x9") = dr("학습주제").ToString() : row("x10") = dr("관련영역1").ToString()
                row("x11") = dr("관련영역2").ToString() : row("x12") = dr("관련영역3").ToString()
                row("x13") = dr("시수").ToString() : row("x14") = dr("비고").ToString()
                row("x15") = dr("담당").ToString() : row("x16") = dr("적용과목").ToString()
                webRows.Add(row)
            Next
            Dim sv As Boolean? = Services.EduApiClient.BigyoSave(city, school, year, myId, webRows)
            ' A result of Nothing means the API gave no answer and control falls through to the
            ' direct DB path. True or False returns at once without falling back.
            If sv.HasValue Then
                Return If(sv.Value, webRows.Count & "건 웹 공유 저장", "웹 저장 실패(서버)")
            End If
        End If
        '○ 2단계: DB 직결 폴백
        Dim maria As Connector3.MariaDB = Nothing
        Try
            maria = New Connector3.MariaDB()
            maria.DBConnect = WebConn

            If Not maria.Connect() Then Return "웹 연결 실패(로컬만 저장)"

            ' 테이블 자동생성 및 x16 칸 추가(결과는 확인하지 않고 계속 진행)
            maria.Close() : maria.Execute(CreateSql)
            maria.Close() : maria.Execute(AlterSubjectSql)  ' 기존 테이블에 x16 추가(이미 있으면 무해)

            maria.Close()
            ' All of this user's rows for the city, school and year are deleted and then
            ' re-inserted, so the server set mirrors shareDt.
            maria.Execute(
                 "Delete From TB_HangsaBigyo " &
                 "Where xSido='" & EscSql(city) & "' " &
                 "And xSchool='" & EscSql(school) & "' " &
                 "And xYear='" & EscSql(year) & "' " &
                 "And xClassId='" & EscSql(myId) & "'")

            Dim okCount As Integer = 0
            For rowIdx = 0 To dt.Rows.Count - 1
                Dim dr As DataRow = dt.Rows(rowIdx)
                ' xNum is rowIdx+1, while x1 keeps the 순번 from dt. If dt rows 1–3 are saved and
                ' row 2 lacks share fields, xNum becomes 1,2 but x1 becomes 1,3.
                Dim vals As String = String.Format(
                    "('{0}','{1}','{2}','{3}','{4}','{5}','{6}','{7}','{8}','{9}','{10}','{11}','{12}','{13}','{14}','{15}','{16}','{17}','{18}','{19}','{20}')",
                    rowIdx + 1,
                    EscSql(city), EscSql(school), EscSql(year), EscSql(myId),
                    EscSql(dr("순번").ToString()), EscSql(dr("날짜").ToString()), EscSql(dr("요일").ToString()),
                    EscSql(dr("대상학년").ToString()), EscSql(dr("대상반").ToString()), EscSql(dr("행사명").ToString()),
                    EscSql(dr("시작시간").ToString()), EscSql(dr("종료시간").ToString()), EscSql(dr("학습주제").ToString()),
                    EscSql(dr("관련영역1").ToString()), EscSql(dr("관련영역2").ToString()), EscSql(dr("관련영역3").ToString()),
                    EscSql(dr("시수").ToString()), EscSql(dr("비고").ToString()),
                    EscSql(dr("담당").ToString()), EscSql(dr("적용과목").ToString()))
                maria.Close()
                If maria.Execute(
                    "Insert Into TB_HangsaBigyo " &
                    "(xNum,xSido,xSchool,xYear,xClassId,x1,x2,x3,x4,x5,x6,x7,x8,x9,x10,x11,x12,x13,x14,x15,x16) " &
                    "Values " & vals) Then
                    ' okCount counts only successful inserts, so the reported number can be lower
                    ' than the row count.
                    okCount += 1
                End If
            Next
            maria.Exit()
            Return okCount & "건 웹 공유 저장"
        Catch ex As Exception
            ' Exit is attempted again in the Catch, with its own errors ignored, so a failure
            ' still returns a status string.
            Try : maria.Exit() : Catch : End Try
            Return "웹 저장 실패(로컬만): " & ex.Message
        End Try
    End Function

End Class
End Namespace
