' Runs two self-tests on the year timetable form and writes each result to a log file. Both tests
' reload the grid with LoadData first and report PASS, FAIL or SKIP as text rather than throwing.
' The undo test clears one cell, moves focus off the grid and sends Ctrl+Z through the form's
' command-key handling. The fit test runs the full sort, builds and applies the fit plan, and
' compares each subject's hours with its standard. A per-period counter of filled cells reads the
' same day and period columns that the undo test scans.
Imports FarPoint.Win.Spread
Imports System.IO
Imports System.Text

Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm

    '===== 나의 학반 =====

    '===== 되살리기 (Undo) =====

    ' ─────────────────────────────────────────────────────────────────────────
    ' Ctrl+Z 포커스 시험
    '   표에 포커스가 없어도 Ctrl+Z로 지운 칸이 되살아나는지 확인.
    ' ─────────────────────────────────────────────────────────────────────────
    Public Sub RunUndoFocusSelfTest(logPath As String)
        Dim sb As New StringBuilder()
        Try
            sb.AppendLine("=== Ctrl+Z 포커스 시험 (undofocus) === " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
            sb.AppendLine(String.Format("학반={0}-{1}", thak, tban))

            ' Reloading first means the scan and the undo stack start from the stored timetable,
            ' not from earlier edits on the form.
            LoadData(Nothing)

            Dim sheet As SheetView = Spread.ActiveSheet
            Dim hitRow As Integer = -1
            Dim hitCol As Integer = -1
            Dim lastRow As Integer = AiFitLastDataRow(sheet)
            ' Rows start at 2 and hidden rows are skipped. Each of the five days spans ten columns
            ' from dayCols, so the first match is the topmost row, then the earliest day and
            ' period.
            For r As Integer = 2 To lastRow
                If Not sheet.Rows(r).Visible Then Continue For
                For di As Integer = 0 To 4
                    For p As Integer = 0 To 9
                        Dim col As Integer = dayCols(di) + p
                        If col < sheet.ColumnCount Then
                            ' Only cells where 보호갈래 returns an empty string and whose text is not
                            ' blank qualify, so the cleared cell has a value that can come back.
                            If 보호갈래(sheet, r, col) = "" AndAlso SafeGetText(sheet, r, col).Trim() <> "" Then
                                hitRow = r
                                hitCol = col
                                ' Exit For leaves only the period loop, so the hitRow checks below
                                ' are needed to stop the day and row loops too.
                                Exit For
                            End If
                        End If
                    Next
                    If hitRow >= 0 Then Exit For
                Next
                If hitRow >= 0 Then Exit For
            Next

            If hitRow < 0 Then
                sb.AppendLine("[SKIP] 고칠 수 있는 보통 칸을 못 찾았습니다")
            Else
                Dim original As String = SafeGetText(sheet, hitRow, hitCol)
                sb.AppendLine(String.Format("고를 칸 = ({0},{1}) 원래 '{2}'", hitRow, hitCol, original))
                ' The undo entry must capture the cell before it is cleared; taken afterwards it
                ' would store the empty value and undo would restore nothing.
                Dim undoEntry As 되살리기수 = 수담기(sheet, New Point() {New Point(hitCol, hitRow)}, "시험지움")
                sheet.Cells(hitRow, hitCol).Value = ""
                수기록(undoEntry)
                sb.AppendLine(String.Format("지운 뒤 = '{0}' · 되살리기 스택 {1}", SafeGetText(sheet, hitRow, hitCol), _되살리기.Count))

                Try
                    ' Focus goes to the subject combo so the grid no longer holds focus. Any
                    ' exception here is swallowed and shows up as gridFocused being True.
                    cboSubject.Focus()
                Catch
                End Try
                Dim gridFocused As Boolean = Spread IsNot Nothing AndAlso Spread.ContainsFocus
                sb.AppendLine(String.Format("포커스 옮김 → 표에 포커스 있나 = {0} (False여야 시험이 뜻이 있다)", gridFocused))

                Dim msg As Message = Nothing
                ' An empty Message is passed because only the key value is tested. This goes
                ' through the same ProcessCmdKey path a real Ctrl+Z press would take.
                Dim handled As Boolean = ProcessCmdKeyForTest(msg, Keys.Z Or Keys.Control)
                Dim nowText As String = SafeGetText(sheet, hitRow, hitCol)
                sb.AppendLine(String.Format("Ctrl+Z 받음={0} · 지금 값='{1}' (원래 '{2}'로 돌아와야 함)", handled, nowText, original))
                sb.AppendLine()
                ' PASS needs both conditions. If the grid still had focus, a restored value would
                ' not prove that Ctrl+Z works without it.
                sb.AppendLine("RESULT: " & If(nowText = original AndAlso Not gridFocused,
                    "PASS — 표에 커서가 없어도 Ctrl+Z가 먹습니다",
                    String.Format("FAIL — 값 '{0}' · 표포커스 {1}", nowText, gridFocused)))
            End If
        Catch ex As Exception
            sb.AppendLine("[FAIL] " & ex.ToString())
        End Try
        ' A failed log write is ignored, so the test never throws to its caller.
        Try : File.WriteAllText(logPath, sb.ToString(), Encoding.UTF8) : Catch : End Try
    End Sub

    ''' <summary>
    ''' Wraps ProcessCmdKey so the test can feed a key to the form directly. The message is passed
    ''' ByRef to it unchanged.
    ''' </summary>
    Private Function ProcessCmdKeyForTest(ByRef m As Message, k As Keys) As Boolean
        Return ProcessCmdKey(m, k)
    End Function

    ' 해당 요일·교시에 보이는 행 중 교과가 채워진 보통 칸의 수
    Private Function 교시남음(dayIdx As Integer, period As Integer) As Integer
        If Spread.Sheets.Count = 0 Then
            Return 0
        Else
            Dim sheet As SheetView = Spread.ActiveSheet
            Dim valid As New HashSet(Of String)(validSubjects)
            ' period is 1-based, so for example dayIdx 0 with period 3 reads column dayCols(0)+2.
            Dim col As Integer = dayCols(dayIdx) + (period - 1)
            Dim filled As Integer = 0
            Dim lastRow As Integer = AiFitLastDataRow(sheet)
            For r As Integer = 2 To lastRow
                If Not sheet.Rows(r).Visible Then Continue For
                ' A column past the sheet's end skips every row, so the count is 0.
                If Not (col < sheet.ColumnCount) Then Continue For
                Dim cellTag As String = If(sheet.Cells(r, col).Tag, "").ToString()
                ' A null Tag counts as empty. Only untagged or "normal" cells are counted, so
                ' tagged cells are left out.
                If cellTag <> "" AndAlso cellTag <> "normal" Then Continue For
                Dim cellText As String = SafeGetText(sheet, r, col).Trim()
                ' Text must exactly match a validSubjects entry after trimming; any other text
                ' does not count.
                If cellText <> "" AndAlso valid.Contains(cellText) Then filled += 1
            Next
            Return filled
        End If
    End Function

    ' ─────────────────────────────────────────────────────────────────────────
    ' 전체정렬 → 인공지능 시수맞춤 후 편성시수 검증
    '   초과분 정리 후 기준 있는 교과의 시수가 기준과 맞는지 확인.
    ' ─────────────────────────────────────────────────────────────────────────
    Public Sub RunAiOverFitSelfTest(logPath As String)
        Dim sb As New StringBuilder()
        Try
            sb.AppendLine("=== 전체정렬 → 인공지능 시수맞춤 (초과분 정리) 자가검증 ===")
            sb.AppendLine($"학반={thak}-{tban} 연도={AppSettings.gYear}")

            LoadData(Nothing)

            ' The standard hours are summed once here; that sum is used again later to work out
            ' the hours with no standard.
            Dim kijun = GetKijunHours()
            Dim kijunSum As Integer = kijun.Values.Sum()
            sb.AppendLine("기준시수 합=" & kijunSum & "  (" & String.Join(" ", kijun.Select(Function(kv) kv.Key & kv.Value)) & ")")

            Dim before = CalcSubjectHours()
            sb.AppendLine("LoadData 직후 편성합=" & before.Values.Sum())

            RunFullSort(False)

            Dim after = CalcSubjectHours()
            sb.AppendLine("전체정렬 후 편성합=" & after.Values.Sum() &
                          "  (" & String.Join(" ", after.OrderBy(Function(kv) kv.Key).Select(Function(kv) kv.Key & kv.Value)) & ")")

            ' LoadData + 전체정렬 직후의 채움/비움 계획 (적용 전 산출)
            Dim cg As Dictionary(Of String, Integer) = Nothing
            Dim ci As Dictionary(Of String, Integer) = Nothing
            Dim cj As Dictionary(Of String, Integer) = Nothing
            Dim cl As List(Of String) = Nothing
            Dim cr As List(Of Integer()) = Nothing
            Dim cs As Dictionary(Of String, String) = Nothing
            ' The plan is built from the state after the full sort but before it is applied. cl,
            ' whose entries are logged as unresolved, is filled by this call.
            Dim cAiMoves = BuildAiFitPlan(cg, ci, cj, cl, cr, cs)

            ' Moves are grouped by whether Before and After are empty: After empty counts as
            ' clearing, Before empty only as filling, both set as replacing.
            sb.AppendLine("인공지능 계획 이동 수=" & cAiMoves.Count & "  (비움=" & cAiMoves.Where(Function(m) m.After = "").Count &
                          ", 채움=" & cAiMoves.Where(Function(m) m.Before = "" AndAlso m.After <> "").Count &
                          ", 교체=" & cAiMoves.Where(Function(m) m.Before <> "" AndAlso m.After <> "").Count & ")")

            ' 교체 중 국어를 낀 것의 비율 — 문제 되는 교체가 국어 쪽에 몰리는지 확인용
            Dim cAiReps = cAiMoves.Where(Function(m) m.Before <> "" AndAlso m.After <> "").ToList()
            Dim cAiKuk = cAiReps.Where(Function(m) AiFitKey(m.Before) = AiFitAxisSubject OrElse AiFitKey(m.After) = AiFitAxisSubject).Count()
            ' CInt rounds half to even, so for example 3 of 8 replacements (37.5) shows as 38%.
            sb.AppendLine("  교체 중 국어를 낀 것 " & cAiKuk & "/" & cAiReps.Count &
                          If(cAiReps.Count > 0, " (" & CInt(cAiKuk * 100.0 / cAiReps.Count) & "%)", ""))

            ApplyAiFitMoves(cAiMoves)

            Dim cc = CalcSubjectHours()
            Dim kopso As Integer = cc.Values.Sum()
            sb.AppendLine("인공지능 후 편성합=" & kopso)

            Dim bad As Integer = 0
            For Each kv In kijun
                ' A subject with a standard but no scheduled hours counts as 0, so it adds to bad.
                Dim cn As Integer = If(cc.ContainsKey(kv.Key), cc(kv.Key), 0)
                sb.AppendLine(String.Format("  {0}: 기준{1} → {2} (차이 {3})", kv.Key, kv.Value, cn, cn - kv.Value))
                If cn <> kv.Value Then bad += 1
            Next
            If cl IsNot Nothing AndAlso cl.Count > 0 Then
                sb.AppendLine("미해결:")
                For Each x In cl : sb.AppendLine("  - " & x) : Next
            End If

            ' 학자시간·재량활동 — 시간표에 있지만 기준 없는 편성분
            Dim freeHours As Integer = kopso - kijunSum
            sb.AppendLine("학자시간·재량(기준 없는 편성분) = " & freeHours & "시수")

            sb.AppendLine("")
            sb.AppendLine(If(bad = 0,
                "RESULT: PASS — 인공지능이 6교과를 기준(" & kijunSum & ")에 정확히 맞춤 (재량 " & freeHours & "시수는 정상)",
                "RESULT: FAIL — 기준 있는 교과 불일치 " & bad & "개"))
        Catch ex As Exception
            sb.AppendLine("ERROR: " & ex.ToString())
        End Try
        ' WriteAllText without an encoding writes UTF-8 with no byte order mark, unlike the undo
        ' test's log.
        Try : File.WriteAllText(logPath, sb.ToString()) : Catch : End Try
    End Sub

End Class
End Namespace
