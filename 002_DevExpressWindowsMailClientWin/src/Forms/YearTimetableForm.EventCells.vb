' Writes public holidays, grade events, whole-day events and 비교과 activities into the year
' timetable sheet, one character or short label per period column. Each written cell gets a Tag
' and an owner entry in the occupancy map 점유, which later steps use to tell where regular subjects
' may not go. ApplyHolidaysAndEventsToDataCells resets that map and bigyoCellOwner, fills
' holidays, then grade events, and hands off to Apply비교과Cells, which yields to cells already held
' by a higher-ranked owner. Overlap checking runs on a background task and returns to the UI
' thread, where shared flags stop the warning from repeating and hold it back while a
' fixed-overlap prompt is open.
Option Strict Off
Imports FarPoint.Win.Spread


Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm

    Private Const CW_동 As Integer = 15

#Region "행사·공휴일·점유지도"

    ''' <summary>
    ''' Returns True when a regular subject must not go in cell (r, c): either the occupancy map
    ''' blocks it or the cell's Tag is one of the reserved kinds. A failed map lookup falls through
    ''' to the tag test, and a failed tag read leaves the tag empty, which gives False.
    ''' </summary>
    Private Function 교과들어갈수없나(s As SheetView, r As Integer, c As Integer) As Boolean
        Try
            If 점유.교과막힘(r, c) Then Return True
        Catch
        End Try
        Dim tag As String = ""
        Try
            tag = If(s.Cells(r, c).Tag, "").ToString()
        Catch
        End Try
        Select Case tag
            Case "holiday", "event", "fixed", "vacation", "summary", "sem2_separator",
                "eventday"
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Records an occupant for (r, c) in 점유. A date that Date.TryParse accepts is rewritten as
    ''' yyyy-MM-dd so entries from different sources share one form; an empty or unparseable ymd
    ''' passes through unchanged. Errors from the map are ignored.
    ''' </summary>
    Private Sub 점유적기(r As Integer, c As Integer, who As Modules.YearTime.점유주체,
                         Optional disp As String = "", Optional src As String = "",
                         Optional ymd As String = "", Optional gyosi As Integer = 0)
        Try
            Dim d As Date
            If ymd <> "" AndAlso Date.TryParse(ymd, d) Then ymd = d.ToString("yyyy-MM-dd")
        Catch
        End Try
        Try
            점유.설정(r, c, who, disp, src, ymd, gyosi)
        Catch
        End Try
    End Sub

    Private Sub 겹침점검()
        ' Grade and class are copied into locals before the task starts, so the background query
        ' uses the values current at call time.
        Dim Year = thak, Term = tban
        Try
            ' The list is built off the UI thread and handed back through BeginInvoke, because
            ' 겹침표시 updates the banner and may open a dialog.
            Task.Run(Sub()
                         Dim lst As List(Of Modules.Hangsa.HangsaBigyoConflict.겹침) =
                             Modules.Hangsa.HangsaBigyoConflict.겹침목록By학년반(Year, Term)
                         Me.BeginInvoke(Sub() 겹침표시(lst))
                     End Sub)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Stores the latest list, refreshes the banner, logs, and decides on the alert: no alert once
    ''' _겹침알림함 is set, and a postponed one (via _겹침밀림) while _고정겹침묻는중 is true, for 겹침밀린알림 to show
    ''' later.
    ''' </summary>
    Private Sub 겹침표시(lst As List(Of Modules.Hangsa.HangsaBigyoConflict.겹침))
        Try
            _겹침목록 = lst
            ' A Nothing list counts as zero overlaps: only the banner refresh and a log entry, no
            ' dialog.
            Dim cnt As Integer = If(lst Is Nothing, 0, lst.Count)

            If cnt = 0 Then
                Try : 안내띠갱신() : Catch : End Try
                Modules.Hangsa.HangsaBigyoConflict.로그("120 연간시간표", thak, tban, lst, "띠=숨김 알림창=없음")
                Return
            End If

            Try : 안내띠갱신() : Catch : End Try

            Dim 알림결과 As String
            ' The log label mirrors the branch taken below.
            If _겹침알림함 Then
                알림결과 = "아니오(이미 알림)"
            ElseIf _고정겹침묻는중 Then
                알림결과 = "미룸(고정 겹침 창이 먼저)"
                _겹침밀림 = True
            Else
                알림결과 = "예(처음 한 번)"
            End If
            Modules.Hangsa.HangsaBigyoConflict.로그("120 연간시간표", thak, tban, lst,
                "띠=표시 알림창=" & 알림결과)

            If Not _겹침알림함 AndAlso Not _고정겹침묻는중 Then
                겹침알림창()
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Shows an alert that 겹침표시 postponed. The flag is cleared first so the postponed alert fires
    ''' once; it is dropped if an alert was already shown meanwhile or the stored list is now empty.
    ''' </summary>
    Private Sub 겹침밀린알림()
        If Not _겹침밀림 Then Return
        _겹침밀림 = False
        If _겹침알림함 Then Return
        If _겹침목록 Is Nothing OrElse _겹침목록.Count = 0 Then Return
        겹침알림창()
    End Sub

    ''' <summary>
    ''' The shown flag is set before the modal box opens, so a 겹침표시 that runs while it is open sees
    ''' the flag and shows no second box. The message lists up to 15 overlaps.
    ''' </summary>
    Private Sub 겹침알림창()
        _겹침알림함 = True
        Try
            Utils.EduMsg.Show(
                Modules.Hangsa.HangsaBigyoConflict.안내문(_겹침목록, 15),
                "행사와 비교과가 겹칩니다",
                MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Catch
        End Try
    End Sub

    Private Sub btn겹침자세히_Click(sender As Object, e As EventArgs) Handles btn겹침자세히.Click
        Try
            ' With nothing stored, the user is told so and the banner is hidden.
            If _겹침목록 Is Nothing OrElse _겹침목록.Count = 0 Then
                Utils.EduMsg.Show("지금은 겹치는 것이 없습니다.",
                    "행사 ↔ 비교과", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Try : 겹침배너Panel.Visible = False : Catch : End Try
                Return
            End If
            ' The detail box lists up to 30 overlaps where the automatic alert lists 15.
            Utils.EduMsg.Show(
                Modules.Hangsa.HangsaBigyoConflict.안내문(_겹침목록, 30),
                "행사와 비교과가 겹칩니다",
                MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Catch
        End Try
    End Sub

    Private Sub Dump점유(단계 As String)
        ' Runs only when the environment variable EASYEDU_OCCUPY is exactly "1"; appends a headed
        ' summary and full dump of the occupancy map to occupy.log in the startup folder.
        If Environment.GetEnvironmentVariable("EASYEDU_OCCUPY") <> "1" Then Return
        Try
            Dim path As String = System.IO.Path.Combine(Application.StartupPath, "occupy.log")
            Dim sb As New System.Text.StringBuilder()
            sb.AppendLine("=== 점유 지도 [" & 단계 & "] " & Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & thak & "학년" & tban & "반 " & hakki & " ===")
            sb.AppendLine(점유.요약())
            sb.Append(점유.덤프())
            sb.AppendLine()
            System.IO.File.AppendAllText(path, sb.ToString(), System.Text.Encoding.UTF8)
        Catch
        End Try
    End Sub

#End Region

#Region "행사·공휴일을 칸에 적기"

    ''' <summary>
    ''' Rebuilds all marks from scratch. 비교과 rows are drawn last so they see the holiday and event
    ''' tags and occupants already in place. Counts are returned by reference; an exception stops
    ''' the remaining steps and leaves the counts where they got to.
    ''' </summary>
    Private Sub ApplyHolidaysAndEventsToDataCells(s As SheetView, Optional ByRef outHolidayCount As Integer = 0, Optional ByRef outSchoolEventCount As Integer = 0, Optional ByRef outGradeEventCount As Integer = 0)
        outHolidayCount = 0
        outSchoolEventCount = 0
        outGradeEventCount = 0
        bigyoCellOwner.Clear()
        Try : 점유.초기화() : Catch : End Try
        Try
            Dim dt공휴 As DataTable = Data.EasyEduDb.Get공휴일(thak)
            For Each row As DataRow In dt공휴.Rows
                Dim 날짜 As String = row("날짜").ToString().Trim()
                If 날짜 = "" Then Continue For
                Dim 휴일이름 As String = If(dt공휴.Columns.Contains("휴일명"), row("휴일명").ToString().Trim(), "")
                ' Holidays whose name contains 방학 or 개학 are not drawn here.
                If 휴일이름.Contains("방학") OrElse 휴일이름.Contains("개학") Then Continue For
                Dim r As Integer = FindRowByDate(날짜)
                ' Only rows from 2 down and day indexes 0 to 4 are drawn; anything else is
                ' skipped.
                If r < 2 Then Continue For
                Dim dayIdx As Integer = GetDayIndex(row, 날짜)
                If dayIdx < 0 OrElse dayIdx > 4 Then Continue For
                Dim 이름 As String = ""
                If dt공휴.Columns.Contains("휴일명") Then 이름 = row("휴일명").ToString().Trim()
                If 이름 = "" Then 이름 = "휴"
                Dim baseCol As Integer = dayCols(dayIdx)
                ' The name is spelled one character per period across the day's 10 columns,
                ' stopping at COL_BIGO: a two-character name fills base+0 and base+1 and blanks
                ' base+2 to base+9, all tagged holiday. An unnamed holiday shows 휴.
                For ch As Integer = 0 To 9
                    Dim col As Integer = baseCol + ch
                    If col < s.ColumnCount AndAlso col < COL_BIGO Then
                        If ch < 이름.Length Then s.Cells(r, col).Value = 이름.Substring(ch, 1) Else s.Cells(r, col).Value = ""
                        s.Cells(r, col).Tag = "holiday"
                        점유적기(r, col, Modules.YearTime.점유주체.공휴일, If(ch < 이름.Length, 이름.Substring(ch, 1), ""), "공휴일 " & 이름, 날짜, ch + 1)
                    End If
                Next
                ' Counted once per holiday row, not per cell.
                outHolidayCount += 1
            Next

            Dim dt학년행사 As DataTable = Data.EasyEduDb.Get학년행사(thak)
            For Each row As DataRow In dt학년행사.Rows
                Dim 날짜 As String = row("날짜").ToString().Trim()
                If 날짜 = "" Then Continue For
                Dim 행사이름 As String = row("행사명").ToString().Trim()
                If 행사이름 = "" Then Continue For
                Dim r As Integer = FindRowByDate(날짜)
                If r < 2 Then Continue For
                Dim dayIdx As Integer = GetDayIndex(row, 날짜)
                If dayIdx < 0 OrElse dayIdx > 4 Then Continue For
                ' Events whose 적용과목 is 행사일 cover the whole day and are drawn by Apply행사일Cells
                ' instead of a period range.
                If dt학년행사.Columns.Contains("적용과목") AndAlso
                   row("적용과목").ToString().Trim() = "행사일" Then
                    Apply행사일Cells(s, r, dayCols(dayIdx), 행사이름)
                    outGradeEventCount += 1
                    Continue For
                End If
                ' Defaults to periods 1 to 10. When both time columns exist and both are blank,
                ' the row is skipped. Integer.TryParse sets its output to 0 on failure, so an
                ' unparseable start clamps to 1 and an unparseable end collapses the range to the
                ' start period.
                Dim 시작교시 As Integer = 1, 끝교시 As Integer = 10
                If dt학년행사.Columns.Contains("시작시간") AndAlso dt학년행사.Columns.Contains("종료시간") Then
                    Dim a As String = row("시작시간").ToString().Replace("교시", "").Trim()
                    Dim b As String = row("종료시간").ToString().Replace("교시", "").Trim()
                    If a = "" AndAlso b = "" Then Continue For
                    If a <> "" Then Integer.TryParse(a, 시작교시)
                    If b <> "" Then Integer.TryParse(b, 끝교시)
                End If
                ' For example 3교시 to 5교시 gives 3..5 and fills base+2 to base+4; 0 to 12 becomes
                ' 1..10; 6 to 4 becomes 6..6.
                If 시작교시 < 1 Then 시작교시 = 1
                If 끝교시 > 10 Then 끝교시 = 10
                If 끝교시 < 시작교시 Then 끝교시 = 시작교시
                ' Label defaults to 행. A subject with a short name is passed through 모드코드; one
                ' with no short name uses 모드코드 of the full name when 영역판정 finds a 창체 area,
                ' otherwise its first character.
                Dim label As String = "행"
                If dt학년행사.Columns.Contains("적용과목") Then
                    Dim sub_ As String = row("적용과목").ToString().Trim()
                    If sub_ <> "" Then
                        label = SubjectToShort(sub_)
                        If label = "" Then
                            Dim zn As Modules.창체영역 = Modules.ChangcheRule.영역판정(sub_)
                            If zn <> Modules.창체영역.없음 Then
                                label = Modules.ChangcheRule.모드코드(sub_)
                            Else
                                label = sub_.Substring(0, 1)
                            End If
                        Else
                            label = Modules.ChangcheRule.모드코드(label)
                        End If
                    End If
                End If
                Dim col As Integer = dayCols(dayIdx)
                ' These cells are written without checking existing tags, so a grade event on a
                ' holiday date replaces the holiday characters within its period range.
                For ch As Integer = 시작교시 - 1 To 끝교시 - 1
                    Dim ccol As Integer = col + ch
                    If ccol < s.ColumnCount AndAlso ccol < COL_BIGO Then
                        s.Cells(r, ccol).Value = label
                        s.Cells(r, ccol).Tag = "event"
                        점유적기(r, ccol, Modules.YearTime.점유주체.행사, label, "학년행사 " & 행사이름, 날짜, ch + 1)
                    End If
                Next
                outGradeEventCount += 1
            Next
            Apply비교과Cells(s)
        Catch ex As Exception
            Debug.WriteLine("ApplyHolidaysAndEventsToDataCells 오류: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Spells a whole-day event name across the day's columns, skipping holiday and vacation cells
    ''' without using up a character: with columns 0 and 1 on holiday, a four-character name fills
    ''' columns 2 to 5 and columns 6 to 9 get blanks. Written cells are tagged eventday, locked and
    ''' styled; their occupancy entry gets no date.
    ''' </summary>
    Private Sub Apply행사일Cells(s As SheetView, r As Integer, baseCol As Integer, eventName As String)
        Dim idx As Integer = 0
        For ch As Integer = 0 To 9
            Dim col As Integer = baseCol + ch
            If col >= s.ColumnCount OrElse col >= COL_BIGO Then Exit For
            Dim tg As String = If(s.Cells(r, col).Tag, "").ToString()
            If tg = "holiday" OrElse tg = "vacation" Then Continue For
            Dim ch1 As String = If(idx < eventName.Length, eventName.Substring(idx, 1), "")
            idx += 1
            s.Cells(r, col).Value = ch1
            s.Cells(r, col).Tag = "eventday"
            점유적기(r, col, Modules.YearTime.점유주체.행사일, ch1, "행사일(종일) " & eventName, "", ch + 1)
            s.Cells(r, col).Locked = True
            s.Cells(r, col).BackColor = AppSettings.ClrEventBg
            s.Cells(r, col).ForeColor = Color.FromArgb(0, 90, 200)
            s.Cells(r, col).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
        Next
    End Sub

    ''' <summary>
    ''' Rows are skipped when date, name or subject is blank, when they target another class, or
    ''' when the display letter is not allowed for this grade. Cells tagged holiday, eventday or
    ''' vacation are skipped silently; cells kept for a higher-ranked owner are skipped and counted.
    ''' </summary>
    Private Sub Apply비교과Cells(s As SheetView)
        Dim 건너뛴칸 As Integer = 0
        Try
            Dim dt As DataTable = Load비교과Rows()
            ' Exit Sub leaves the whole method, so the skip log and UpdateOverlayHours below do
            ' not run when no rows load.
            If dt Is Nothing Then Exit Sub
            For Each row As DataRow In dt.Rows
                Dim 날짜 As String = row("날짜").ToString().Trim()
                Dim 행사이름 As String = row("행사명").ToString().Trim()
                If 날짜 = "" OrElse 행사이름 = "" Then Continue For
                ' 0 means every class; a blank or unparseable value also ends up 0 through
                ' TryParse.
                Dim 대상반 As Integer = 0
                Integer.TryParse(row("대상반").ToString().Trim(), 대상반)
                If 대상반 <> 0 AndAlso 대상반 <> tban Then Continue For
                Dim r As Integer = FindRowByDate(날짜)
                If r < 2 Then Continue For
                Dim dayIdx As Integer = GetDayIndex(row, 날짜)
                If dayIdx < 0 OrElse dayIdx > 4 Then Continue For
                ' Unlike grade events, blank times here mean the full day rather than a skipped
                ' row; clamping follows the same rules.
                Dim 시작교시 As Integer = 1
                Dim 끝교시 As Integer = 10
                Dim s0 As String = row("시작시간").ToString().Replace("교시", "").Trim()
                Dim e0 As String = row("종료시간").ToString().Replace("교시", "").Trim()
                If s0 <> "" Then Integer.TryParse(s0, 시작교시)
                If e0 <> "" Then Integer.TryParse(e0, 끝교시)
                If 시작교시 < 1 Then 시작교시 = 1
                If 끝교시 > 10 Then 끝교시 = 10
                If 끝교시 < 시작교시 Then 끝교시 = 시작교시
                Dim 과목이름 As String = If(dt.Columns.Contains("적용과목"), row("적용과목").ToString().Trim(), "")
                If 과목이름 = "" Then Continue For
                Dim 짧은이름 As String = SubjectToShort(과목이름)
                Dim 표시글자 As String = If(짧은이름 <> "", 짧은이름, 과목이름.Substring(0, 1))
                표시글자 = Modules.ChangcheRule.모드코드(표시글자)
                ' A 비교과 whose letter is not in the grade's allowed set is never drawn.
                Dim 이학년글자 = 학년과목글자()
                If Not 이학년글자.Contains(표시글자) Then
                    Debug.WriteLine("비교과 적용과목이 이 학년에 없음 → 건너뜀: " & 과목이름 & " (" & 날짜 & ")")
                    Continue For
                End If
                ' The owner comes from 담당아이디 when present and non-blank, otherwise from 담당.
                Dim 주인이름 As String = If(dt.Columns.Contains("담당아이디"), row("담당아이디").ToString().Trim(), "")
                If 주인이름 = "" Then 주인이름 = row("담당").ToString().Trim()
                Dim baseCol As Integer = dayCols(dayIdx)
                For ch As Integer = 시작교시 - 1 To 끝교시 - 1
                    Dim col As Integer = baseCol + ch
                    If col < s.ColumnCount AndAlso col < COL_BIGO Then
                        Dim 누가 As Modules.YearTime.점유주체 =
                            Modules.YearTime.점유주체.없음
                        Try : 누가 = 점유.주인(r, col) : Catch : End Try
                        Dim tg0 As String = If(s.Cells(r, col).Tag, "").ToString()
                        If tg0 = "holiday" OrElse tg0 = "eventday" OrElse tg0 = "vacation" Then Continue For
                        ' With entries in the map, rank decides: an occupant ranked above 비교과
                        ' keeps the cell, an equal or lower one is overwritten, so a later 비교과 row
                        ' replaces an earlier one. With an empty map, the event tag alone keeps
                        ' grade-event cells.
                        If Not 점유.비었는가 AndAlso
                           Modules.YearTime.점유지도.순위(누가) > Modules.YearTime.점유지도.순위(Modules.YearTime.점유주체.비교과) Then
                            건너뛴칸 += 1
                            Continue For
                        ElseIf 점유.비었는가 AndAlso tg0 = "event" Then
                            건너뛴칸 += 1
                            Continue For
                        End If
                        s.Cells(r, col).Value = 표시글자
                        s.Cells(r, col).Tag = "event"
                        ' Keyed by "row,col" text, e.g. "5,17"; cleared at the start of each full
                        ' rebuild.
                        bigyoCellOwner(r & "," & col) = 주인이름
                        점유적기(r, col, Modules.YearTime.점유주체.비교과, 표시글자, "비교과 " & 행사이름, 날짜, ch + 1)
                    End If
                Next
            Next
        Catch ex As Exception
            Debug.WriteLine("Apply비교과Cells 오류: " & ex.Message)
        End Try
        ' An extra overlap.log line is written only when EASYEDU_OVERLAP is "1".
        If 건너뛴칸 > 0 Then
            Debug.WriteLine("비교과가 행사 칸을 건너뜀: " & 건너뛴칸 & "칸")
            If Environment.GetEnvironmentVariable("EASYEDU_OVERLAP") = "1" Then
                Try
                    System.IO.File.AppendAllText(
                        System.IO.Path.Combine(Application.StartupPath, "overlap.log"),
                        "  [화면] 비교과가 이미 임자 있는 칸을 건너뜀 = " & 건너뛴칸 & "칸 (행사 우선)" & vbCrLf,
                        System.Text.Encoding.UTF8)
                Catch
                End Try
            End If
        End If
        ' Runs after all 비교과 cells are placed.
        Try : UpdateOverlayHours() : Catch : End Try
    End Sub

    ''' <summary>
    ''' Allowed cell letters for the current grade: catalog codes via NameToCode plus their 모드코드
    ''' forms, four extra letters when thak is 2 or less, 학 always, and nine split letters when
    ''' gChangcheSplit is on. The set is cached on first use even if building it threw partway, and
    ''' is not keyed by grade or setting, so _학년과목글자캐시 must be cleared when either changes.
    ''' </summary>
    Private Function 학년과목글자() As HashSet(Of String)
        If _학년과목글자캐시 IsNot Nothing Then Return _학년과목글자캐시
        Dim result As New HashSet(Of String)
        Try
            Dim codes As String() = SubjectCatalog.적용과목목록(thak, False, False)
            For Each nm As String In codes
                Dim code = SubjectCatalog.NameToCode(nm)
                If code = "" Then Continue For
                result.Add(code)
                Dim 모드 = Modules.ChangcheRule.모드코드(code)
                If 모드 <> "" Then result.Add(모드)
            Next
            If thak <= 2 Then
                result.Add("통") : result.Add("바") : result.Add("슬") : result.Add("즐")
            End If
            result.Add("학")
            If AppSettings.gChangcheSplit Then
                For Each f As String In {"정", "보", "한", "독", "환", "외", "인", "문", "안"}
                    result.Add(f)
                Next
            End If
        Catch
        End Try
        _학년과목글자캐시 = result
        Return result
    End Function

#End Region

#Region "칸 글자 점검 기록"

    ''' <summary>
    ''' Reports cells whose text is not an allowed letter: walks rows from 2, skipping summary and
    ''' separator rows and rows with blank column 2, and checks 10 columns for each of six day
    ''' indexes, ignoring blocked cells, jeondam cells, blanks and allowed text.
    ''' </summary>
    Friend Sub RunGhostSelfTest(logPath As String)
        Dim sb As New System.Text.StringBuilder()
        Try
            Dim s As SheetView = Spread.ActiveSheet
            Dim 허용 = 학년과목글자()
            sb.AppendLine($"학년={thak} 반={tban} 창체분리={AppSettings.gChangcheSplit}")
            sb.AppendLine($"허용 글자: {String.Join(" ", 허용.OrderBy(Function(x) x))}")

            Dim s2Row As Integer = FindSem2SeparatorRow(s)
            Dim dayNames() As String = {"월", "화", "수", "목", "금", "토"}

            Dim 걸린칸 As Integer = 0
            For r As Integer = 2 To s.RowCount - 1
                Dim rtag As String = If(s.Cells(r, 0).Tag, "").ToString()
                If rtag = "summary" OrElse rtag = "sem2_separator" Then Continue For
                If SafeGetText(s, r, 2).Trim() = "" Then Continue For

                For dayIdx As Integer = 0 To 5
                    For ch As Integer = 0 To 9
                        Dim col As Integer = dayCols(dayIdx) + ch
                        ' Exit For leaves only the period loop; the next day is still checked.
                        If col >= s.ColumnCount OrElse col >= COL_BIGO Then Exit For
                        If 교과들어갈수없나(s, r, col) Then Continue For
                        Dim tg As String = ""
                        Try : tg = If(s.Cells(r, col).Tag, "").ToString() : Catch : End Try
                        If tg = "jeondam" Then Continue For
                        Dim txt As String = SafeGetText(s, r, col).Trim()
                        If txt = "" OrElse 허용.Contains(txt) Then Continue For
                        걸린칸 += 1
                        sb.AppendLine($"  {SafeGetText(s, r, 2).Trim()} {dayNames(dayIdx)}{ch + 1}교시 : '{txt}' (Tag='{tg}')")
                    Next
                Next
            Next
            sb.AppendLine($"걸린 칸 = {걸린칸}")
        Catch ex As Exception
            sb.AppendLine("오류: " & ex.ToString())
        End Try
        ' isDirty is cleared whether or not the scan succeeded; the log replaces any earlier file
        ' and starts with a UTF-8 byte order mark.
        isDirty = False
        Try
            System.IO.File.WriteAllText(logPath, sb.ToString(), New System.Text.UTF8Encoding(True))
        Catch
        End Try
    End Sub

#End Region

End Class
End Namespace
