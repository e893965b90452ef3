' Checks the current user's rows in the event sheet before saving, and keeps the form's summary
' line and unsaved-change state up to date. CheckOverlaps is the entry point: it rejects the first
' row that overlaps another teacher's event in allRows, collects informational notes about
' holidays, weekends and grade events, then passes control to ClearMyTimesOnConflict. That method
' asks OverlapGuard for conflicts and, if the user agrees, blanks the period cells of the
' conflicting rows. Grade and school event lookups try the web service first and fall back to the
' local database when that yields nothing. Their results are cached per grade in hangsaChkCache
' and schoolHangsaChkCache, which CheckOverlaps clears at the start of every check. Periods are
' treated as closed ranges: an end before the start collapses to the start, and a start of 0 means
' no period.
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Modules.Hangsa

Namespace Forms
Partial Public Class BigyoHangsaForm
    Inherits EduXtraForm

    ' ── 내부 데이터 상태 ──

    ' 겹침 차단 검사용 웹 캐시 (학년 → 행사 목록)

    ' ============================================================
    '  겹침 차단 검사: 내 행을 검사해서, 다른 교사 행사와 겹치면
    '   거부 팝업을 띄우고 해당 셀을 포커스하고 False를 반환
    ' ============================================================
    Private Function CheckOverlaps() As Boolean
        Dim s As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet
        Dim notes As New List(Of String)
        ' Clearing both caches here makes each check fetch event data afresh, but at most once per
        ' grade within this call.
        hangsaChkCache.Clear()
        schoolHangsaChkCache.Clear()
        ' Only rows whose column 4 holds myId are checked, so other teachers' rows on screen never
        ' block the save.
        For r As Integer = 1 To s.RowCount - 1
            If CellText(s, r, 4) <> myId Then Continue For
            Dim d As String = NormDate(CellText(s, r, 2))
            If d = "" Then Continue For
            Dim g As Integer = GradeInt(CellText(s, r, 5))
            Dim ban As Integer = BanInt(CellText(s, r, 6))
            Dim p1 As Integer = ParsePeriod(CellText(s, r, 9))
            Dim p2 As Integer = ParsePeriod(CellText(s, r, COL_END))
            ' A missing or smaller end period turns the row into a single period. For example,
            ' start 3 with end 0 becomes 3~3.
            If p2 < p1 Then p2 = p1
            If g = 0 OrElse p1 = 0 Then Continue For
            If allRows IsNot Nothing Then
                For Each row As DataRow In allRows.Rows
                    Dim owner As String = CStr(If(row("OWNER"), ""))
                    If owner = "" OrElse owner = myId Then Continue For
                    If NormDate(CStr(If(row("DATE"), ""))) <> d Then Continue For
                    If GradeInt(CStr(If(row("GRADE"), ""))) <> g Then Continue For
                    Dim ban2 As Integer = BanInt(CStr(If(row("BAN"), "")))
                    ' Ban 0 on either side counts as the whole grade, so it clashes with every
                    ' class of that grade. Two different nonzero classes never clash.
                    If ban <> ban2 AndAlso ban <> 0 AndAlso ban2 <> 0 Then Continue For
                    Dim q1 As Integer = ParsePeriod(CStr(If(row("START"), "")))
                    Dim q2 As Integer = ParsePeriod(CStr(If(row("END"), "")))
                    If q2 < q1 Then q2 = q1
                    If q1 = 0 Then Continue For
                    ' This is a closed-interval intersection test. Periods 2~4 against 4~5 overlap
                    ' because 2<=5 and 4<=4. Periods 2~3 against 4~5 do not, because 4<=3 fails.
                    If p1 <= q2 AndAlso q1 <= p2 Then
                        Notify("겹치는 비교과 행사가 있습니다. 저장할 수 없습니다." & vbCrLf & vbCrLf &
                               "· 날짜: " & CellText(s, r, 2) & vbCrLf &
                               "· 대상: " & CellText(s, r, 5) & " " & CellText(s, r, 6) & vbCrLf &
                               "· 교시: " & CellText(s, r, 9) & "~" & CellText(s, r, COL_END) & vbCrLf &
                               "· 상대: " & CStr(If(row("DAMDANG"), "")) & " / " & CStr(If(row("EVENT"), "")), "겹침 차단")
                        ' Focusing the row's date cell and returning at once means only the first
                        ' conflict found is reported. Rows after it are not checked.
                        Spread.ActiveSheet.SetActiveCell(r, 2)
                        Return False
                    End If
                Next
            End If
            Try
                ' holidaySet is filled by Load공휴일Set with the same NormDate form, so the Contains
                ' lookup compares like with like.
                If holidaySet IsNot Nothing AndAlso holidaySet.Contains(d) Then notes.Add(CellText(s, r, 2) & " 은(는) 공휴일·휴업일입니다")
            Catch ex As Exception
            End Try
            Try
                Dim wd As String = CellText(s, r, 3)
                If wd = "토" OrElse wd = "일" Then notes.Add(CellText(s, r, 2) & " 은(는) " & wd & "요일(주말)입니다")
            Catch ex As Exception
            End Try
            Try
                ' Each row gets at most one grade-event note, because both matching branches leave
                ' the loop with Exit For.
                For Each ev As Tuple(Of String, Integer, Integer, String) In Get학년행사For검사(g)
                    If ev.Item1 <> d Then Continue For
                    Dim e1 As Integer = ev.Item2
                    Dim e2 As Integer = ev.Item3
                    ' A grade event with no start period is treated as taking the whole day, so
                    ' any row on that date gets a note.
                    If e1 = 0 Then
                        notes.Add(CellText(s, r, 2) & " " & g & "학년 학년행사 '" & ev.Item4 & "' (교시 없음·같은 날)")
                        Exit For
                    End If
                    If p1 <= e2 AndAlso e1 <= p2 Then
                        notes.Add(CellText(s, r, 2) & " " & g & "학년 학년행사 '" & ev.Item4 & "'")
                        Exit For
                    End If
                Next
            Catch ex As Exception
            End Try
        Next
        ' This runs only after every row has passed the other-teacher test. If the user cancels
        ' the clearing prompt there, the save is refused.
        If Not ClearMyTimesOnConflict() Then Return False
        ' The notes never block saving. They are shown only once the save has been allowed.
        If notes.Count > 0 Then Notify("참고 " & notes.Count & "건" & vbCrLf & vbCrLf & String.Join(vbCrLf, notes), "확인")
        Return True
    End Function

    ' ============================================================
    '  저장 가능 검사(겹칠 때 교시만 비우고 저장)
    ' ============================================================
    ' 겹치는 화면행의 교시(9,10)를 지웁니다.
    Private Function ClearMyTimesOnConflict() As Boolean
        Dim dt As Date
        Dim s As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet
        Dim hitRows As New List(Of Integer)
        Dim sb As New StringBuilder()
        Try
            For r As Integer = 1 To s.RowCount - 1
                If CellText(s, r, 4) <> myId Then Continue For
                ' Here the date and periods are read with OverlapGuard's own parsers, not
                ' NormDate/ParsePeriod, so which rows count as usable can differ from
                ' CheckOverlaps.
                If Not OverlapGuard.날짜읽기(CellText(s, r, 2), dt) Then Continue For
                Dim g As Integer = GradeInt(CellText(s, r, 5))
                Dim ban As Integer = BanInt(CellText(s, r, 6))
                Dim p1 As Integer = OverlapGuard.교시읽기(CellText(s, r, 9))
                Dim p2 As Integer = OverlapGuard.교시읽기(CellText(s, r, COL_END))
                If g = 0 OrElse p1 <= 0 Then Continue For
                ' OverlapGuard.검사 returns every reason this row collides, and one row can produce
                ' several hits. Any hit at all marks the row for clearing.
                Dim hits As List(Of OverlapGuard.걸림) = OverlapGuard.검사(OverlapGuard.종류.비교과, dt, p1, p2, g, ban, "")
                If hits.Count = 0 Then Continue For
                hitRows.Add(r)
                ' The "~end" part is shown only when the end period is greater than the start. A
                ' single-period row prints just "N교시".
                sb.AppendLine("  " & dt.ToString("M.d") & "(" & OverlapGuard.요일한글(dt) & ") " & p1 & "교시" & If(p2 > p1, "~" & p2 & "교시", ""))
                sb.AppendLine("    비웁니다 →  내 비교과 「" & CellText(s, r, 7) & "」  (" & OverlapGuard.대상표기(g, ban) & ")")
                For Each hit As OverlapGuard.걸림 In hits
                    If hit.갈래 = "수업없는날" Then
                        sb.AppendLine("    까닭    →  수업이 없는 날 (" & hit.사유 & ")")
                    Else
                        sb.AppendLine("    겹친 상대 →  " & hit.사유 & " 「" & hit.상대 & "」" & If(hit.주제 <> "", " : " & hit.주제, ""))
                    End If
                Next
            Next
        Catch ex As Exception
            ' If scanning fails, the method returns True and the save goes ahead with no periods
            ' cleared.
            Return True
        End Try
        If hitRows.Count = 0 Then Return True
        Dim msg As String = "겹치는 행사 " & hitRows.Count & "건의 교시를 비우고 저장합니다." & vbCrLf & vbCrLf & sb.ToString()
        ' Any answer other than OK aborts the save before a single cell is changed.
        If DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(msg, "겹침 정리", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) <> DialogResult.OK Then Return False
        For Each y As Integer In hitRows
            Try
                ' Only the start and end period cells are blanked. The row's date, target and name
                ' stay as they were.
                s.Cells(y, 9).Value = ""
                s.Cells(y, COL_END).Value = ""
            Catch ex As Exception
            End Try
        Next
        Return True
    End Function

    ' 학년행사 조회(웹, 없으면 로컬 DB) — 학년별 캐시
    Private Function Get학년행사For검사(g As Integer) As List(Of Tuple(Of String, Integer, Integer, String))
        ' A cached list is returned even when it is empty, so a grade with no events is not
        ' queried again within the same check.
        If hangsaChkCache.ContainsKey(g) Then Return hangsaChkCache(g)
        Dim result As New List(Of Tuple(Of String, Integer, Integer, String))
        Try
            ' Web rows use coded keys: x2 is read as the date, x5/x6 as start/end periods, and x4
            ' as the event name.
            Dim rows As List(Of Dictionary(Of String, String)) = DevExpress.WindowsMailClient.Win.Services.EasyEduWebApi.Load학년행사FromWeb(AppSettings.gCity, AppSettings.gSchool, g, AppSettings.gYear)
            If rows IsNot Nothing Then
                For Each h As Dictionary(Of String, String) In rows
                    Dim d As String = NormDate(DicV(h, "x2"))
                    If d = "" Then Continue For
                    Dim p1 As Integer = ParsePeriod(DicV(h, "x5"))
                    Dim p2 As Integer = ParsePeriod(DicV(h, "x6"))
                    If p2 < p1 Then p2 = p1
                    result.Add(Tuple.Create(d, p1, p2, DicV(h, "x4")))
                Next
            End If
        Catch ex As Exception
        End Try
        ' The local database is used both when the web call throws and when it returns no usable
        ' rows.
        If result.Count = 0 Then
            Try
                Dim dt As DataTable = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get학년행사(g)
                For Each row As DataRow In dt.Rows
                    Dim d As String = NormDate(row("날짜").ToString())
                    If d = "" Then Continue For
                    Dim p1 As Integer = ParsePeriod(row("시작시간").ToString())
                    Dim p2 As Integer = ParsePeriod(row("종료시간").ToString())
                    If p2 < p1 Then p2 = p1
                    result.Add(Tuple.Create(d, p1, p2, row("행사명").ToString()))
                Next
            Catch ex As Exception
            End Try
        End If
        hangsaChkCache(g) = result
        Return result
    End Function

    ' 학교행사 조회(웹, 없으면 로컬 DB) — 해당 학년 표시가 있는 행사만
    Private Function Get학교행사For검사(g As Integer) As List(Of Tuple(Of String, Integer, Integer, String))
        If schoolHangsaChkCache.ContainsKey(g) Then Return schoolHangsaChkCache(g)
        Dim result As New List(Of Tuple(Of String, Integer, Integer, String))
        Try
            Dim rows As List(Of Dictionary(Of String, String)) = DevExpress.WindowsMailClient.Win.Services.EasyEduWebApi.Load학교행사FromWeb(AppSettings.gCity, AppSettings.gSchool, AppSettings.gYear)
            If rows IsNot Nothing Then
                For Each h As Dictionary(Of String, String) In rows
                    ' The grade flag key is built from the grade number: grade 1 reads "x7" and
                    ' grade 3 reads "x9". Only "1", "Y" or "O" count as marked.
                    Dim flag As String = DicV(h, "x" & (6 + g))
                    If flag <> "1" AndAlso flag <> "Y" AndAlso flag <> "O" Then Continue For
                    Dim d As String = NormDate(DicV(h, "x2"))
                    If d = "" Then Continue For
                    ' School events read their periods from x15/x16, not the x5/x6 used for grade
                    ' events.
                    Dim p1 As Integer = ParsePeriod(DicV(h, "x15"))
                    Dim p2 As Integer = ParsePeriod(DicV(h, "x16"))
                    If p2 < p1 Then p2 = p1
                    result.Add(Tuple.Create(d, p1, p2, DicV(h, "x4")))
                Next
            End If
        Catch ex As Exception
        End Try
        If result.Count = 0 Then
            Try
                Dim dt As DataTable = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get학교행사()
                Dim col As String = "학년" & g
                For Each row As DataRow In dt.Rows
                    Dim v As String = ""
                    ' If the table has no column for this grade, v stays empty and every row is
                    ' skipped.
                    If dt.Columns.Contains(col) Then v = row(col).ToString()
                    If v <> "1" AndAlso v <> "Y" AndAlso v <> "O" Then Continue For
                    Dim d As String = NormDate(row("날짜").ToString())
                    If d = "" Then Continue For
                    Dim p1 As Integer = ParsePeriod(row("시작시간").ToString())
                    Dim p2 As Integer = ParsePeriod(row("종료시간").ToString())
                    If p2 < p1 Then p2 = p1
                    result.Add(Tuple.Create(d, p1, p2, row("행사명").ToString()))
                Next
            Catch ex As Exception
            End Try
        End If
        schoolHangsaChkCache(g) = result
        Return result
    End Function

    Private Shared Function DicV(d As Dictionary(Of String, String), key As String) As String
        ' Returns an empty string when the dictionary is Nothing, the key is missing, or the
        ' stored value is Nothing.
        If Not (d IsNot Nothing AndAlso d.ContainsKey(key)) OrElse d(key) Is Nothing Then Return ""
        Return d(key)
    End Function

    Private Sub Load공휴일Set()
        ' The set is cleared first, so a failed load leaves it empty or only partly filled instead
        ' of keeping stale dates.
        holidaySet.Clear()
        Try
            Dim dt As DataTable = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get공휴일(0)
            If dt Is Nothing Then Return
            For Each row As DataRow In dt.Rows
                Dim d As String = NormDate(row("날짜").ToString())
                ' Only normalized dates exactly 8 characters long are kept. Anything NormDate
                ' cannot turn into that form is dropped.
                If d.Length = 8 Then holidaySet.Add(d)
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub OnFormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        ' The prompt appears only when there are unsaved changes and the form is editable.
        ' Otherwise the form closes silently.
        If Not isDirty OrElse Not 편집가능 Then Return
        Dim r As DialogResult = DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("저장(=학교 전체 공유) 안 한 변경이 있습니다." & vbCrLf & "저장하고 닫을까요?",
            "공유 안 됨", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
        If r = DialogResult.Cancel Then
            e.Cancel = True
        ElseIf r = DialogResult.Yes Then
            OnSave()
            ' OnSave is expected to clear isDirty on success. If the flag is still set, the save
            ' was cancelled or failed, so the form stays open.
            If isDirty Then e.Cancel = True ' 저장 취소/실패면 창 안 닫음
        End If
    End Sub

    ' ── 공유 안 된 변경(isdirty) 표시 ──
    Private Sub BuildShareBadge()
    End Sub
    Private Sub UpdateShareBadge()
        If shareBadge IsNot Nothing Then shareBadge.Visible = False
    End Sub
    Private Sub SetDirty(v As Boolean)
        ' The flag is read by OnFormClosing, so it must stay in step with whether changes have
        ' been saved.
        isDirty = v
        UpdateShareBadge()
    End Sub

    ' ── 상단 정보라인 — '전체 N건 · 내 M건 · YYYY학년도' ──
    Private Sub UpdateInfo()
        Dim s As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet
        Dim total As Integer = 0, mine As Integer = 0
        ' 비교과 시간통계 — '비-이름' 괄호도 교사별로 합산
        Dim htotal As New Dictionary(Of String, Integer)
        Dim horder As New List(Of String)
        For r As Integer = 1 To s.RowCount - 1
            ' A row counts when it has an event name (column 7) or a date (column 2). Fully blank
            ' rows are skipped.
            If CellText(s, r, 7) = "" AndAlso CellText(s, r, 2) = "" Then Continue For
            total += 1
            Dim chk As String = CellText(s, r, 4)
            If chk = myId Then mine += 1
            ' Removing the "비-" prefix merges a teacher's "비-name" entries with the plain name, so
            ' "비-A" and "A" add to one total.
            Dim teacher As String = chk.Replace("비-", "").Trim()
            If teacher = "" Then teacher = CellText(s, r, COL_DAMDANG).Trim()
            If teacher = "" Then teacher = "(미지정)"
            ' Both statements after Then run only for a new teacher. This records the first-seen
            ' order that the stats line uses.
            If Not htotal.ContainsKey(teacher) Then htotal(teacher) = 0 : horder.Add(teacher)
            htotal(teacher) += RowHours(s, r)
        Next
        infoLabel.Text = "전체 " & total & "건 · 내 " & mine & "건 · " & AppSettings.gYear
        ' 비교과 시간통계(읽기전용 한 줄) — 교사별 교시 합산
        If horder.Count = 0 Then
            lblStats.Text = "비교과 교사별 시간통계 :   (자료 없음)"
        Else
            Dim parts As New List(Of String)
            Dim gt As Integer = 0
            For Each teacher As String In horder
                parts.Add(teacher & " " & htotal(teacher) & "시간")
                gt += htotal(teacher)
            Next
            ' The grand total is the sum of the per-teacher hours just listed, so it always
            ' matches the parts shown.
            lblStats.Text = "비교과 교사별 시간통계 :      " & String.Join("       ", parts) & "          (합계 " & gt & "시간)"
        End If
    End Sub

    ' 행의 시간: 시수 열이 있으면 그 값, 없으면 교시 범위
    Private Function RowHours(s As FarPoint.Win.Spread.SheetView, r As Integer) As Integer
        Dim sisu As String = CellText(s, r, COL_SISU).Trim()
        If sisu <> "" Then
            ' An explicit hours value in the COL_SISU column takes priority, but only if it parses
            ' to a positive number.
            Dim n As Integer = ParsePeriod(sisu)
            If n > 0 Then Return n
        End If
        Dim p1 As Integer = ParsePeriod(CellText(s, r, 9))
        Dim p2 As Integer = ParsePeriod(CellText(s, r, COL_END))
        ' The range is inclusive, so periods 3~5 give 3 hours. If the end is missing or before the
        ' start, a valid start still counts as 1 hour.
        If p1 > 0 AndAlso p2 >= p1 Then Return p2 - p1 + 1
        If p1 > 0 Then Return 1
        Return 0
    End Function

End Class
End Namespace
