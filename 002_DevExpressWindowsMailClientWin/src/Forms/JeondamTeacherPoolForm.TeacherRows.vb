' Fills the teacher grid's twenty slots from the server roster and handles related server
' housekeeping. LoadTeachersGrid clears every slot and fetches the roster. It hands each record to
' PlaceTeacherRow, which picks a slot from the id's first letter and spreads subjects and grades
' across columns. It then shows only the named slots, builds the status line and recalculates
' hours. 떠난슬롯정리 blanks server timetable data for vacated slots, 기본시간표어긋남안내 compares stored
' allocations with on-screen totals, and 배당시수를208로 runs a dry run of JeondamAllocSync before the
' real save.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports DevExpress.WindowsMailClient.Win.Services
Imports System.Web

Namespace Forms
Partial Public Class JeondamTeacherPoolForm
    Inherits EduXtraForm

    ' ══════════════════════════════════════════════════════════════
    '  col[2]=강사이름, col[4]=인원, col[5]=담당과목(전체)
    '  col[6~10]=분할과목1~5
    '  col[11]=학년선택, col[13~18]=1~6학년 체크
    '  col[19]=교육청전달, col[20]=시수, col[21]=과부족, col[22]=비고

    ' ── 지도서 배당 동기화용 슬롯 스냅샷 ──

    ' ───────────── 서버 명부로 슬롯 다시 그리기 ─────────────
    Private Sub LoadTeachersGrid(statusSuffix As String)
        Dim sh As SheetView = fpTeacher.ActiveSheet
        ' _suppressGrid stays True for the whole redraw and is cleared only after the status text
        ' is final, before the compact view and hour recalculation run.
        _suppressGrid = True

        ' 슬롯 20칸 비우기
        For i As Integer = 1 To SLOT_COUNT
            ' Every slot's first row is wiped before placing, so a teacher missing from the new
            ' roster leaves an empty, later hidden, slot instead of stale values.
            sh.Cells(슬롯첫행(i), 2).Value = Nothing
            sh.Cells(슬롯첫행(i), 4).Value = Nothing
            sh.Cells(슬롯첫행(i), 5).Value = Nothing
            For c As Integer = 6 To 10
                sh.Cells(슬롯첫행(i), c).Value = Nothing
            Next
            sh.Cells(슬롯첫행(i), COL_GRADESEL).Value = Nothing
            ' Columns COL_GRADE1 to 18 are the six grade checkboxes, reset to False rather than
            ' Nothing.
            For c As Integer = COL_GRADE1 To 18
                sh.Cells(슬롯첫행(i), c).Value = False
            Next
            sh.Cells(슬롯첫행(i), COL_BASIS).Value = Nothing
            sh.Cells(슬롯첫행(i), COL_TIME).Value = Nothing
            sh.Cells(슬롯첫행(i), COL_DIFF).Value = Nothing
            sh.Cells(슬롯첫행(i), COL_DESC).Value = Nothing
            Try
                ' The height reset is wrapped on its own so one failing row does not stop the
                ' remaining slots from being cleared.
                sh.Rows(슬롯첫행(i)).Height = 34
            Catch
            End Try
        Next

        ' Without school information no server call is made; the notice is prefixed to the
        ' caller's suffix, and Trim drops the trailing space when the suffix is empty.
        If sido = "" OrElse schoolFull = "" Then
            statusSuffix = ("학교 정보가 없습니다. 등록(사용자 등록)을 먼저 해주세요. " & statusSuffix).Trim()
        Else
            Dim 명부 As List(Of Dictionary(Of String, String)) = Nothing
            ' The roster is only requested when the server API is in use; otherwise 명부 stays
            ' Nothing and the "not received" notice is shown.
            If EduApiClient.UseServerApi() Then 명부 = 서버명부읽기재시도()
            If 명부 IsNot Nothing Then
                Try
                    ' The room map is rebuilt from scratch, because PlaceTeacherRow only adds
                    ' entries.
                    _방배정.Clear()
                    For Each r In 명부
                        ' Null values become empty strings. Only "room" is checked with
                        ' ContainsKey, so a record missing another key throws, and the empty Catch
                        ' stops placing the rest while keeping rows already drawn.
                        PlaceTeacherRow(sh, If(r("id"), ""), If(r("name"), ""), If(r("sCount"), ""),
                                        If(r("subjects"), ""), If(r("grades"), ""), If(r("timeNum"), ""),
                                        If(r("desc"), ""), If(r.ContainsKey("room"), If(r("room"), ""), ""))
                    Next
                Catch
                End Try
            Else
                statusSuffix = ("명부를 받지 못했습니다. [조회]를 다시 눌러 주세요. " & statusSuffix).Trim()
            End If
        End If

        ' 이름이 있는 슬롯만 보이기
        Dim 보이는수 As Integer = 0
        For i As Integer = 1 To SLOT_COUNT
            ' Visibility depends only on the name cell in column 2.
            Dim 있음 As Boolean = (If(sh.Cells(슬롯첫행(i), 2).Value, "")).ToString().Trim() <> ""
            sh.Rows(슬롯첫행(i)).Visible = 있음
            If 있음 Then 보이는수 += 1
        Next

        lblStatus.Text = statusSuffix
        학기다름배지갱신()

        ' 외부강사·비교과로 보이는 이름 안내
        Try
            ' Names flagged by 강사같은이름 are listed at most four at a time; six flagged names print
            ' as "6명(a·b·c·d…)".
            Dim 의심 As New List(Of String)
            For i As Integer = 1 To SLOT_COUNT
                Dim nm As String = (If(sh.Cells(슬롯첫행(i), 2).Value, "")).ToString().Trim()
                If nm <> "" AndAlso 강사같은이름(nm) Then 의심.Add(nm)
            Next
            If 의심.Count > 0 Then
                lblStatus.Text &= "   ⚠외부강사·비교과로 보이는 이름 " & 의심.Count & "명(" &
                    String.Join("·", 의심.Take(4)) & If(의심.Count > 4, "…", "") &
                    ") — 외부강사는 학반 설정에서 비교과 칸(비-이름)으로 옮기고, 수업은 비교과행사에서 날짜로 놓으세요"
            End If
        Catch
        End Try

        Dim footer As String = EduApiClient.WebDbFooter("tuk")
        If footer <> "" Then lblStatus.Text &= "   " & footer
        ' _baseStatus captures the status line before the hour recalculation below runs.
        _baseStatus = lblStatus.Text
        _suppressGrid = False
        ApplyCompactView()
        ' Clearing the cache makes 반열학급수맞춤 read the class counts again for this load.
        _classMapCache = Nothing
        반열학급수맞춤()

        Try
            For i As Integer = 1 To SLOT_COUNT
                ' Only visible slots are recalculated, and the balance status is computed once
                ' after all of them.
                If sh.Rows(슬롯첫행(i)).Visible Then RecalcTeacherTime(sh, 슬롯첫행(i))
            Next
            UpdateBalanceStatus(sh)
        Catch
        End Try
    End Sub

    ' ── 학년별 학급수에 맞춰 반 열 보이기 ──
    Private Sub 반열학급수맞춤()
        Try
            If _classMapCache Is Nothing Then
                ' The class-count map is loaded lazily and reused until LoadTeachersGrid clears
                ' it.
                _classMapCache = JeondamHoursCalc.학급수맵()
            End If
            Dim sh = fpTeacher.ActiveSheet
            For i As Integer = 1 To 6
                Dim 반수 As Integer = 0
                ' Negative counts clamp to 0, a missing or zero count falls back to 5, and
                ' anything above 8 is capped. A grade with 10 classes shows 8 columns, and one
                ' with no entry shows 5.
                If _classMapCache IsNot Nothing AndAlso _classMapCache.ContainsKey(i) Then _
                                        반수 = Math.Max(0, _classMapCache(i))
                If 반수 <= 0 Then 반수 = 5 ' 학급수 미입력 안전망
                반수 = Math.Min(반수, 8) ' 반 열은 8개까지
                For g As Integer = 1 To 8
                    Try
                        ' Each column is set in its own Try so one bad column index does not skip
                        ' the other classes.
                        sh.Columns(학년반열(i, g)).Visible = (g <= 반수)
                    Catch
                    End Try
                Next
            Next
        Catch
        End Try
    End Sub

    ' ───────────── 슬롯에 서버 명부 한 줄 그리기 ─────────────
    Private Sub PlaceTeacherRow(s As SheetView, xid As String, jname As String, sCount As String,
                                subjectsCsv As String, gradesCsv As String, timeNum As String, desc As String,
                                Optional roomsJoined As String = "")

        ' Records without an id cannot be mapped to a slot and are dropped.
        If xid Is Nothing OrElse xid.Length < 1 Then Exit Sub

        ' 배정 방 기억: 과목명→방
        Try
            ' Rooms are matched to subjects by position in server order, before sorting. The key
            ' is id, ChrW(2) and the trimmed subject. An empty normalized room adds no entry.
            Dim subjectNames() As String = (If(subjectsCsv, "")).Split(New String() {", "}, StringSplitOptions.RemoveEmptyEntries)
            Dim roomNames() As String = (If(roomsJoined, "")).Split("|"c)
            For k As Integer = 0 To subjectNames.Length - 1
                Dim rm As String = 방정본화(If(k < roomNames.Length, roomNames(k), ""))
                If rm <> "" Then _방배정(xid & ChrW(2) & subjectNames(k).Trim()) = rm
            Next
        Catch
        End Try

        ' A~T 순서 기반 슬롯 번호
        Dim idx As Integer = Asc(xid(0)) - 65
        ' The slot comes from the first character's code minus 65, so "A" is slot 1 and "T" is
        ' slot 20. Any other first character, lowercase included, is skipped.
        If idx < 0 OrElse idx >= 20 Then Exit Sub
        Dim rowIdx As Integer = 슬롯첫행(idx + 1)

        ' The name is written only when present; otherwise the cell keeps the Nothing set by the
        ' clearing pass.
        If jname <> "" Then s.Cells(rowIdx, 2).Value = JeondamGridStyle.표시아이디(jname)   ' col[2]: 강사이름
        s.Cells(rowIdx, 4).Value = sCount   ' col[4]: 인원

        ' 담당과목 콤마 → 분할과목 col[6~10]  (col[5]=담당과목 전체)
        Dim subjList As New List(Of String)(
            If(subjectsCsv, "").Split(New String() {", "}, StringSplitOptions.RemoveEmptyEntries))
        ' Sorting happens before either write so the split columns and the full list agree. With
        ' seven subjects, columns 6–10 get the first five sorted ones and column 5 gets all seven.
        SortSubj(subjList)   ' 정렬 후 기록
        Dim subjArr() As String = subjList.ToArray()
        Const SUBJ_MAX As Integer = 5   ' 화면상 수용 한계
        For ci As Integer = 0 To Math.Min(subjArr.Length - 1, SUBJ_MAX - 1)   ' col[6~10]
            s.Cells(rowIdx, 6 + ci).Value = subjArr(ci)
        Next
        s.Cells(rowIdx, 5).Value = String.Join(", ", subjArr)   ' col[5]: 담당과목(전체, 정렬 후)

        Dim gArr() As String = (If(gradesCsv, "")).Split(New String() {", "}, StringSplitOptions.RemoveEmptyEntries)
        ' All six checkboxes are reset here so this method is correct even without the prior
        ' clearing pass.
        For g As Integer = 1 To 6
            s.Cells(rowIdx, COL_GRADE1 + g - 1).Value = False
        Next
        For Each gs As String In gArr
            ' "3학년" parses to 3; text that does not parse leaves 0 and is ignored, as are grades
            ' outside 1–6.
            Dim gn As Integer = 0 : Integer.TryParse(gs.Replace("학년", "").Trim(), gn)
            If gn >= 1 AndAlso gn <= 6 Then
                Dim hasSubj As Boolean = False
                For Each subj As String In subjArr
                    ' A grade is ticked only if at least one of the slot's subjects has weekly
                    ' hours above zero in that grade.
                    If JeondamHoursCalc.주당시수(subj, gn) > 0 Then
                        hasSubj = True : Exit For
                    End If
                Next
                If hasSubj Then s.Cells(rowIdx, COL_GRADE1 + gn - 1).Value = True
            End If
        Next
        ' The grade combo is rebuilt after the checkboxes so it reflects the final ticks.
        RebuildGradeCombo(rowIdx)

        s.Cells(rowIdx, COL_TIME).Value = timeNum
        s.Cells(rowIdx, COL_DESC).Value = desc

    End Sub

    ''' <summary>재조회 뒤, 방금 비운 슬롯에 예전 이름이 남아 있으면 안내한다.
    ''' "함께 정리"를 고르면 그 사람의 전담 자료를 빈 내용으로 저장해 비운다.</summary>
    Private Sub 떠난슬롯정리(slots As List(Of Dictionary(Of String, String)), 이전이름 As Dictionary(Of String, String))
        ' Without a map of earlier names, no slot can be recognised as vacated.
        If 이전이름 Is Nothing OrElse 이전이름.Count = 0 Then Exit Sub
        ' 이제 비어 있는 슬롯(이름 없음)에 예전 이름이 남았나?
        Dim 비운 As New List(Of Tuple(Of String, String))   ' (슬롯, 지워진이름)
        For Each s In slots
            Dim id As String = (If(s("id"), "")).Trim()
            Dim nm As String = (If(s("jname"), "")).Trim()
            ' A slot counts as vacated when its name is now blank but the earlier map still holds
            ' its id.
            If nm = "" AndAlso 이전이름.ContainsKey(id) Then
                비운.Add(Tuple.Create(id, 이전이름(id)))
            End If
        Next
        If 비운.Count = 0 Then Exit Sub

        ' 이 사람이 전담 수업에 들어 있으면 칸 수를 알려 준다.
        Dim 묶음 As New List(Of String)
        Dim 칸수 As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)
        Try
            ' Cell counts are summed per "teacher" value and looked up by slot id. If the call
            ' fails, the prompt simply omits the counts.
            Dim rows = EduApiClient.TukPlanTeachers(sido, schoolFull, tyear)
            If rows IsNot Nothing Then
                For Each r In rows
                    Dim t As String = (If(r("teacher"), "")).Trim()
                    Dim c As Integer = 0
                    Integer.TryParse(If(r("cnt"), "0"), c)
                    If Not 칸수.ContainsKey(t) Then 칸수(t) = 0
                    칸수(t) += c
                Next
            End If
        Catch
        End Try
        For Each v In 비운
            Dim 수 As Integer = If(칸수.ContainsKey(v.Item1), 칸수(v.Item1), 0)
            묶음.Add("· " & v.Item2 & "(" & v.Item1 & ")" & If(수 > 0, " — 전담시간표 " & 수 & "칸", ""))
        Next

        ' Any answer other than Yes leaves the server data untouched.
        If Utils.EduMsg.Show("비운 슬롯 " & 비운.Count & "개의 전담 시간표도 함께 정리할까요?" & vbCrLf &
                   String.Join(vbCrLf, 묶음),
                   "떠난 슬롯 자료 정리",
                   MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
            Exit Sub
        End If
        ' 빈 배열을 저장해 전담 수업 칸을 비운다.
        Dim 지움 As Integer = 0
        For Each v In 비운
            ' Both semesters are overwritten with an empty list. A failed call does not stop the
            ' others, and 지움 counts only people whose saves all succeeded.
            Dim 성공 As Boolean = True
            For Each hk In New String() {"1학기", "2학기"}
                Try
                    If EduApiClient.TukPlanSave(sido, schoolFull, tyear, hk, v.Item1, v.Item2,
                        MakerId(), Date.Now.ToString("yyyy.MM.dd"), New List(Of Dictionary(Of String, String))) < 0 Then 성공 = False
                Catch
                    성공 = False
                End Try
            Next
            ' 연간 배정도 빈 데이터로 실어 보낸다. (실패해도 되돌리지 않는다.)
            For Each hk In New String() {"연간", "1학기", "2학기"}
                Try
                    ' A Nothing result is treated as failure through GetValueOrDefault. This call
                    ' identifies the person by name, while TukPlanSave above receives both id and
                    ' name.
                    If Not EduApiClient.SaveJeondamYear(sido, schoolFull, tyear,
                        Date.Now.ToString("yyyy-MM-dd HH:mm") & " 정리", New List(Of Dictionary(Of String, String)) From {
                        New Dictionary(Of String, String) From {{"semester", hk}, {"teacher", v.Item2}, {"data", ""}}}).GetValueOrDefault() Then 성공 = False
                Catch
                    성공 = False
                End Try
            Next
            If 성공 Then 지움 += 1
        Next
        ' The warning icon and second line appear only when at least one person's saves failed.
        Utils.EduMsg.Show("떠난 슬롯 " & 지움 & "명의 전담 자료를 정리했습니다." &
                   If(지움 < 비운.Count, vbCrLf & (비운.Count - 지움) & "명은 저장하지 못했습니다.", ""), "정리 완료",
                   MessageBoxButtons.OK, If(지움 < 비운.Count, MessageBoxIcon.Warning, MessageBoxIcon.Information))
    End Sub

#Region "배당바뀜안내"

    ''' <summary>조회 뒤, 저장된 배당과 화면의 총합시수가 어긋난 사람이 있으면 안내한다.
    ''' 차이가 없으면 조용하다.</summary>
    Private Sub 기본시간표어긋남안내()
        Try
            ' Only allocation rows of the current semester are summed.
            Dim 학기 = JeondamPlanStore.학기
            Dim rows = EduApiClient.TukPlanTeachers(sido, schoolFull, tyear)
            If rows Is Nothing Then Exit Sub
            ' 지금 배당: 사람별 칸수 합계
            Dim 지금 As New Dictionary(Of String, Integer)(StringComparer.Ordinal)
            For Each r In rows
                If (If(r("hakki"), "")) <> 학기 Then Continue For
                Dim nm As String = (If(r("teacher"), "")).Trim()
                Dim cnt As Integer = 0 : Integer.TryParse(If(r("cnt"), "0"), cnt)
                If nm = "" Then Continue For
                If Not 지금.ContainsKey(nm) Then 지금(nm) = 0
                지금(nm) += cnt
            Next
            ' Without saved allocations for this semester there is nothing to compare and no
            ' message is shown.
            If 지금.Count = 0 Then Exit Sub   ' 저장된 배당 없음 — 조용히
            ' 화면의 총합시수(슬롯별)를 배당과 비교
            Dim sh = fpTeacher.ActiveSheet
            Dim 어긋난 As Integer = 0
            For i As Integer = 1 To SLOT_COUNT
                Dim r As Integer = 슬롯첫행(i)
                If Not sh.Rows(r).Visible Then Continue For
                ' SlotName takes a zero-based index, hence i - 1.
                Dim nm As String = SlotName(i - 1)
                If Not 지금.ContainsKey(nm) Then Continue For
                Dim 시수 As Integer = 0
                ' Only the digits of the total cell are kept, so "24시간" reads as 24. A cell with
                ' no digits gives 0 and is not compared.
                Integer.TryParse(New String((If(sh.Cells(r, COL_GRAND).Value, "").ToString()).Where(Function(ch) Char.IsDigit(ch)).ToArray()), 시수)
                If 시수 > 0 AndAlso 시수 <> 지금(nm) Then 어긋난 += 1
            Next
            If 어긋난 > 0 Then
                Utils.EduMsg.Show("배당이 바뀌었습니다 — 이미 작성된 전담 기본시간표(" & 어긋난 & "명)는 수정이 필요합니다.",
                           "전담/비교과 시간배당", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch
        End Try
    End Sub

#End Region

    Private Sub 배당시수를208로()
        Try
            Dim 학기 As String = JeondamPlanStore.학기
            ' 슬롯 스냅샷(_마지막slots)에서 이름이 있는 슬롯만 넘긴다.
            Dim 이화면slots As List(Of Dictionary(Of String, String)) = Nothing
            If _마지막slots IsNot Nothing Then
                이화면slots = New List(Of Dictionary(Of String, String))()
                ' Only named slots from the last snapshot are passed. If no snapshot exists,
                ' Nothing is passed on.
                For Each s In _마지막slots
                    If (If(s("jname"), "")).Trim() = "" Then Continue For
                    이화면slots.Add(New Dictionary(Of String, String) From {
                        {"id", s("id")}, {"name", s("jname")}, {"subjects", s("subject")},
                        {"grades", s("grade")}, {"gCount", s("gCount")}})
                Next
            End If

            ' 1단계: 서버에 넣지 않고 계산만 해서 지워질 사람이 있는지 미리 안다
            Dim 시뮬 = JeondamAllocSync.계획을208로(
                    sido, schoolFull, tyear, 학기, _banHours, _subjHours,
                    False, 이화면slots)

            ' The first call passes False, so an error from it ends the method before anything is
            ' asked or stored.
            If 시뮬.오류 <> "" Then
                lblStatus.Text &= "   ⚠배당 시수는 서버에 못 담았습니다 — " & 시뮬.오류
                Exit Sub
            End If

            ' The user is asked only when the dry run reports people whose data would be removed.
            If 시뮬.지워짐.Count > 0 Then
                Dim 묻기 = Utils.EduMsg.Show(
                        "이 배당을 저장하면 " & 시뮬.지워짐.Count & "명 것이 지워집니다. 계속할까요?",
                        "전담 배당 시수 저장",
                        MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                If 묻기 <> DialogResult.Yes Then
                    lblStatus.Text &= "   (배당 시수는 서버에 담지 않았습니다)"
                    Exit Sub
                End If
            End If

            ' 2단계: 진짜로 서버에 담는다
            Dim rs As JeondamAllocSync.반영결과 = JeondamAllocSync.계획을208로(
                    sido, schoolFull, tyear, 학기, _banHours, _subjHours,
                    True, 이화면slots)
            ' The second, real call reports its own error or the line and hour totals written for
            ' the semester.
            If rs.오류 <> "" Then
                lblStatus.Text &= "   ⚠" & rs.오류
            Else
                lblStatus.Text &= String.Format("   · 배당 시수 {0}줄 {1}시간을 서버에 담았습니다({2})",
                                                rs.줄수, rs.시간합, 학기)
            End If
        Catch ex As Exception
            ' The label update is wrapped again so a failure while reporting the error cannot
            ' escape the method.
            Try : lblStatus.Text &= "   ⚠배당 시수 서버 반영 오류: " & ex.Message : Catch : End Try
        End Try
    End Sub

End Class
End Namespace
