' Handles the audit side of the specialist-teacher grid form. It works out per-class hours for a
' teacher, warns when grade checkboxes were cleared while timetable rows for those grades remain,
' records and shows who saved last, switches the form to view-only, and lays server per-class
' hours over the grid. LoadTeachers fills the grid, overlays server data, refreshes the save
' label, and only then snapshots the checked grades into _열때학년. 담당학년빠진곳찾기 later compares current
' checkboxes against that snapshot. RecordSaveAudit writes the settings that ShowSaveAudit reads
' back. Most failures are swallowed and become empty or default results.
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class JeondamTeacherPoolForm
    Inherits EduXtraForm

    ''' <summary>
    ''' BanMap is checked first, and an exact grade/class entry wins. If the subject's BanMap has
    ''' any grades but not this grade/class pair, the result is 0 with no fallback. HoursMap applies
    ''' only when BanMap lacks the subject or its map is empty. Example: BanMap(subj) = {3:{2:4}}
    ''' gives 4 for g=3, b=2 and 0 for g=3, b=1.
    ''' </summary>
    Private Function 배당시수(t As JeondamHoursCalc.TeacherAlloc, subj As String, g As Integer, b As Integer, 반목록 As Dictionary(Of Integer, List(Of Integer))) As Integer
        Try
            ' An empty subject, a grade or class of zero or less, or a subject the teacher does
            ' not teach all yield 0.
            If subj = "" OrElse g <= 0 OrElse b <= 0 Then Return 0
            If Not t.Subjects.Contains(subj) Then Return 0

            If t.BanMap IsNot Nothing AndAlso t.BanMap.ContainsKey(subj) Then
                Dim 맵 = t.BanMap(subj)
                If 맵.ContainsKey(g) AndAlso 맵(g).ContainsKey(b) Then
                    Return 맵(g)(b)
                ElseIf 맵.Count > 0 Then
                    Return 0
                End If
            End If

            If t.HoursMap IsNot Nothing AndAlso t.HoursMap.ContainsKey(subj) Then
                If t.HoursMap(subj).ContainsKey(g) Then
                    ' If 반목록 lists classes for this grade and b is not among them, the result is
                    ' 0. Grades missing from 반목록 accept any class.
                    If 반목록 IsNot Nothing AndAlso 반목록.ContainsKey(g) AndAlso
                       Not 반목록(g).Contains(b) Then Return 0
                    Return t.HoursMap(subj)(g)
                End If
            End If
            Return 0
        Catch
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Returns True, letting the save go on, when nothing is reported. Otherwise it shows a Yes/No
    ''' prompt listing each reported line, and only Yes continues.
    ''' </summary>
    Private Function 담당학년줄임알리기() As Boolean
        Dim 빠진 = 담당학년빠진곳찾기()
        If 빠진 Is Nothing OrElse 빠진.Count = 0 Then Return True
        Dim ans = EduMsg.Show(
            "담당학년을 줄였지만 그 학년 수업이 시간표에 남아 있습니다. 저장할까요?" & vbCrLf &
            String.Join(vbCrLf, 빠진),
            "담당학년이 바뀝니다",
            System.Windows.Forms.MessageBoxButtons.YesNo,
            System.Windows.Forms.MessageBoxIcon.Exclamation)
        Return ans = System.Windows.Forms.DialogResult.Yes
    End Function

    ''' <summary>
    ''' Looks at each slot whose first row has a name in column 2 and finds the grades checked at
    ''' load but unchecked now. For those grades it fetches both semesters' plans from the server
    ''' and counts rows whose "grade" parses to that grade. A slot is reported only if some dropped
    ''' grade still has rows. Any exception returns an empty list, which the caller treats as
    ''' nothing to warn about.
    ''' </summary>
    Friend Function 담당학년빠진곳찾기() As List(Of String)
        Try
            Dim 열때 = _열때학년
            ' With no load-time snapshot there is nothing to compare, so no lines are returned.
            If 열때.Count = 0 Then Return New List(Of String)

            Dim sv = fpTeacher.ActiveSheet

            Dim out As New List(Of String)

            For tt = 1 To SLOT_COUNT
                Dim slot = SlotName(tt - 1)
                Dim nm = ((If(sv.Cells(슬롯첫행(tt), 2).Value, "")).ToString()).Trim()
                If nm = "" Then Continue For
                If Not 열때.ContainsKey(slot) Then Continue For

                Dim 현재 As New HashSet(Of Integer)
                ' Converts the column index to a grade number, so column COL_GRADE1 becomes grade
                ' 1.
                For 학년 As Integer = COL_GRADE1 To 18
                    If IsChecked(sv, 슬롯첫행(tt), 학년) Then
                        현재.Add(학년 - COL_GRADE1 + 1)
                    End If
                Next

                Dim 빠진 As New List(Of Integer)
                ' Only grades 1 through 6 are compared against the snapshot.
                For 학년 As Integer = 1 To 6
                    If 열때(slot).Contains(학년) AndAlso Not 현재.Contains(학년) Then
                        빠진.Add(학년)
                    End If
                Next
                If 빠진.Count = 0 Then Continue For

                Dim 남은거 As New List(Of String)
                For Each 기간 As String In New String() {"1학기", "2학기"}
                    ' Makes one server call per semester for each slot that has dropped grades.
                    Dim plan = EduApiClient.TukPlanLoad(sido, schoolFull, tyear, 기간, slot)
                    If plan Is Nothing Then Continue For
                    For Each 줄 In 빠진
                        Dim n As Integer = 0
                        For Each r In plan
                            Dim gg As Integer = 0
                            ' "3학년" and "3" both parse to 3. A missing or unparsable grade leaves
                            ' gg at 0, which never matches because 빠진 holds only 1–6.
                            Integer.TryParse(CStr(If(r.ContainsKey("grade"), r("grade"), "")).Replace("학년", "").Trim(), gg)
                            If gg = 줄 Then n += 1
                        Next
                        ' For example, two grade-4 rows in 1학기 produce "4학년 2칸(1학기)".
                        If n > 0 Then 남은거.Add(줄 & "학년" & " " & CStr(n) & "칸(" & 기간 & ")")
                    Next
                Next
                If 남은거.Count = 0 Then Continue For

                Dim 빠진말 As New List(Of String)
                For Each 줄 In 빠진
                    빠진말.Add(CStr(줄) & "학년")
                Next

                out.Add("· " & slot & " " & nm & " — 담당학년에서 빠짐 : " & String.Join("·", 빠진말) & vbCrLf &
                        "    시간표에 남은 수업 : " & String.Join(" · ", 남은거))
            Next
            Return out
        Catch
            Return New List(Of String)
        End Try
    End Function

    ''' <summary>
    ''' Splits on commas after removing spaces and the 학년 suffix, keeping only integers 1–6. "1학년,
    ''' 3,7" yields {1,3}, and Nothing yields an empty set.
    ''' </summary>
    Private Shared Function 학년집합(gv As String) As HashSet(Of Integer)
        Dim s As New HashSet(Of Integer)
        Try
            For Each t As String In (If(gv, "")).Replace(" ", "").Split(","c)
                Dim n As Integer
                If Integer.TryParse(t.Replace("학년", ""), n) AndAlso n >= 1 AndAlso n <= 6 Then s.Add(n)
            Next
        Catch
        End Try
        Return s
    End Function

    Private Sub RecordSaveAudit()
        Try
            ' Joins MakerId and gTeacher; Trim drops the separating space when either is empty.
            Dim saver As String = (MakerId() & " " & AppSettings.gTeacher).Trim()
            Dim now As String = DateTime.Now.ToString("yyyy-MM-dd HH:mm")
            ' Holds only the latest "saver|time" entry, which ShowSaveAudit splits on "|".
            Data.EasyEduDb.SetSetting("전담저장이력", saver & "|" & now)
            ' A failure while updating the history list does not stop the label refresh below.
            Try
                Dim 예전 As String = Data.EasyEduDb.GetSetting("전담저장이력목록", "")
                Dim 줄들 As New List(Of String)
                줄들.Add(saver & "|" & now)
                If 예전 <> "" Then
                    For Each r As String In 예전.Replace(vbCrLf, vbLf).Split(CChar(vbLf))
                        If r.Trim() <> "" AndAlso 줄들.Count < 30 Then 줄들.Add(r.Trim())
                    Next
                End If
                Data.EasyEduDb.SetSetting("전담저장이력목록", String.Join(vbLf, 줄들))
            Catch
            End Try
            ShowSaveAudit()
        Catch
        End Try
    End Sub

    Private Sub ShowSaveAudit()
        Try
            ' The label is created once and reused. It goes into footerPanel when present,
            ' otherwise onto the form, and clicking it opens ShowSaveHistory.
            If _lblSave Is Nothing Then
                _lblSave = New Label() With {
                    .AutoSize = True, .BackColor = Color.Transparent,
                    .Font = New Font("맑은 고딕", 9.0!, FontStyle.Bold),
                    .ForeColor = Color.FromArgb(47, 111, 180),
                    .Cursor = Cursors.Hand,
                    .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
                AddHandler _lblSave.Click, AddressOf ShowSaveHistory
                Dim host As Control = If(footerPanel, CType(Me, Control))
                host.Controls.Add(_lblSave)
                _lblSave.BringToFront()
            End If
            Dim last As String = Data.EasyEduDb.GetSetting("전담저장이력", "")
            ' "name|time" splits into name and time; a value without "|" leaves the time empty.
            Dim parts = (If(last, "")).Split(CChar("|"))
            Dim nm As String = If(parts.Length > 0, parts(0), "")
            Dim tm = If(parts.Length > 1, parts(1), "")
            _lblSave.Text = If(last = "", "아직 저장한 적이 없습니다",
                               "🔒 마지막 저장 : " & nm & " · " & tm)
            Dim labelParent As Control = _lblSave.Parent
            If labelParent IsNot Nothing Then
                ' Right-aligns the label with a 16-pixel margin and centres it vertically, clamped
                ' to at least x=8 and y=2 on small parents.
                _lblSave.Location = New Point(Math.Max(8, labelParent.ClientSize.Width - _lblSave.Width - 16),
                                              Math.Max(2, (labelParent.ClientSize.Height - _lblSave.Height) \ 2))
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' EASYEDU_207VIEWONLY=1 blocks editing even when EASYEDU_TESTRUN=1 is also set. If the role
    ''' check throws, editing is allowed.
    ''' </summary>
    Private Function 편집권한있나() As Boolean
        If Environment.GetEnvironmentVariable("EASYEDU_207VIEWONLY") = "1" Then Return False
        If Environment.GetEnvironmentVariable("EASYEDU_TESTRUN") = "1" Then Return True
        Try
            Return AppSettings.Is전담() OrElse AppSettings.Is교무연구()
        Catch
            Return True
        End Try
    End Function

    ''' <summary>
    ''' _보기만 is set before any UI change so it holds even if later steps fail. Each change has its
    ''' own Try so one missing control does not skip the rest.
    ''' </summary>
    Private Sub 보기만모드()
        _보기만 = True
        Try
            fpTeacher.ActiveSheet.OperationMode = FarPoint.Win.Spread.OperationMode.ReadOnly
        Catch : End Try
        Try
            fpTeacher.ContextMenuStrip = Nothing
        Catch : End Try
        ' Nothing entries in this array are skipped by the check inside the loop.
        For Each 조작 As Control In New Control() {btnSave, btnLastYear, btnMoveUp, btnMoveDown,
                                     btnAIFit, btnReset207, btnPull1학기, btnBigyo,
                                     _lbl배정안, _lblJeongbon, lblAIDone}
            Try
                If 조작 IsNot Nothing Then 조작.Visible = False
            Catch : End Try
        Next
        Try
            If btn안 IsNot Nothing Then
                For Each b In btn안
                    If b IsNot Nothing Then b.Visible = False
                Next
            End If
        Catch : End Try
        Try
            Text = Text & "  (보기만 — 전담 본인·교무·연구 담당 선생님이 고칩니다)"
        Catch : End Try
        Try
            lblStatus.Text = "보기만 — 전담 선생님 본인과 교무·연구 담당 선생님만 고칠 수 있습니다"
        Catch : End Try
    End Sub

    ''' <summary>
    ''' Loads the current semester's server rows. If none carry a non-zero sisu and the semester is
    ''' 2학기, it falls back to 1학기 rows. The grid snapshot has HoursMap and BanMap cleared so only
    ''' server values remain, RoomMap is rebuilt from _방배정, and the rows are applied before the grid
    ''' is redrawn.
    ''' </summary>
    Private Sub 서버반별시수얹기()
        Dim 학기 = JeondamPlanStore.학기
        Dim 데이터 As List(Of Dictionary(Of String, String)) = Nothing
        Dim 실제학기 As String = 학기
        Try
            ' Without the server API the grid stays as LoadTeachersGrid left it.
            If Not EduApiClient.UseServerApi() Then Exit Sub
            Dim r = EduApiClient.TukTeacher2Load(sido, schoolFull, tyear, 학기)
            If r IsNot Nothing AndAlso r.Item2 IsNot Nothing Then 데이터 = r.Item2
            If 데이터 Is Nothing OrElse Not 데이터.Any(Function(x) 반별시수있나(x)) Then
                If 학기 = "2학기" Then
                    Dim r1 = EduApiClient.TukTeacher2Load(sido, schoolFull, tyear, "1학기")
                    If r1 IsNot Nothing AndAlso r1.Item2 IsNot Nothing AndAlso
                       r1.Item2.Any(Function(x) 반별시수있나(x)) Then
                        데이터 = r1.Item2 : 실제학기 = "1학기"
                    End If
                End If
            End If
        Catch
            데이터 = Nothing
        End Try
        If 데이터 Is Nothing Then Exit Sub
        Dim 반목록 = JeondamAllocSync.반목록읽기(sido, schoolFull)
        Dim 스냅 As List(Of JeondamHoursCalc.TeacherAlloc) = SnapshotFromGrid()
        For Each t In 스냅 : t.HoursMap = Nothing : t.BanMap = Nothing : Next
        For Each t In 스냅
            t.RoomMap = New Dictionary(Of String, String)
            For Each s In t.Subjects
                ' Room assignments are keyed by slot and subject joined with ChrW(2).
                Dim k As String = t.Slot & ChrW(2) & s
                If _방배정.ContainsKey(k) AndAlso _방배정(k) <> "" Then
                    t.RoomMap(s) = _방배정(k)
                End If
            Next
        Next
        For Each r In 데이터
            Try
                Dim num As Integer = 0
                If Not Integer.TryParse(If(r.ContainsKey("num"), r("num"), "") & "", num) Then Continue For
                ' Only rows whose num is odd and between 3 and 41 are used.
                If num < 3 OrElse num > 41 OrElse num Mod 2 = 0 Then Continue For
                Dim slot As String = If(r.ContainsKey("id"), If(r("id"), "").Trim(), "")
                Dim subj As String = If(r.ContainsKey("subject"), If(r("subject"), "").Trim(), "")
                If slot = "" OrElse subj = "" Then Continue For
                Dim 대상 = 스냅.FirstOrDefault(Function(t) t.Slot = slot)
                If 대상 Is Nothing Then Continue For
                ' sisu holds ChrW(2)-separated cells, 15 per grade, and at most 90 are read. Index
                ' i maps to grade i \ 15 + 1 and class position i Mod 15. For example, i=17 gives
                ' grade 2, position 2, and class 반목록(2)(2). Positions at or beyond that grade's
                ' class count are skipped.
                Dim 반들 = (If(r.ContainsKey("sisu"), r("sisu"), "") & "").Split(ChrW(2))
                For i = 0 To Math.Min(반들.Length, 90) - 1
                    Dim 시수 As Integer = 0
                    If Not Integer.TryParse(반들(i).Trim(), 시수) OrElse 시수 <= 0 Then Continue For
                    Dim 학년 As Integer = i \ 15 + 1
                    Dim 반순서 As Integer = i Mod 15
                    If Not 반목록.ContainsKey(학년) OrElse 반순서 >= 반목록(학년).Count Then Continue For
                    Dim 번 As Integer = 반목록(학년)(반순서)
                    If 대상.BanMap Is Nothing Then 대상.BanMap = New Dictionary(Of String, Dictionary(Of Integer, Dictionary(Of Integer, Integer)))
                    If Not 대상.BanMap.ContainsKey(subj) Then 대상.BanMap(subj) = New Dictionary(Of Integer, Dictionary(Of Integer, Integer))
                    If Not 대상.BanMap(subj).ContainsKey(학년) Then 대상.BanMap(subj)(학년) = New Dictionary(Of Integer, Integer)
                    대상.BanMap(subj)(학년)(번) = 시수
                    ' Each grade in HoursMap keeps the largest per-class value, so classes with 2
                    ' and 3 hours store 3 for 배당시수's fallback.
                    If 대상.HoursMap Is Nothing Then 대상.HoursMap = New Dictionary(Of String, Dictionary(Of Integer, Integer))
                    If Not 대상.HoursMap.ContainsKey(subj) Then 대상.HoursMap(subj) = New Dictionary(Of Integer, Integer)
                    대상.HoursMap(subj)(학년) = Math.Max(If(대상.HoursMap(subj).ContainsKey(학년), 대상.HoursMap(subj)(학년), 0), 시수)
                Next
            Catch
            End Try
        Next
        ' Redraws the grid, marks the view source in _보는것, and refreshes the selection look.
        ApplySnapshotToGrid(스냅)
        _보는것 = "서버"
        UpdateSelAnLook()
        ' This status note appears only when the 1학기 fallback supplied the data.
        If 실제학기 <> 학기 Then
            lblStatus.Text = 학기 & " 서버 자료가 없어 1학기 배당을 그대로 폈습니다. 고쳐서 [저장]하면 2학기 자료가 됩니다"
        End If
    End Sub

    ''' <summary>
    ''' True when any sisu cell is non-blank and not "0"; this is the test for whether a semester's
    ''' rows are usable.
    ''' </summary>
    Private Shared Function 반별시수있나(r As Dictionary(Of String, String)) As Boolean
        Try
            Dim 들 = (If(r.ContainsKey("sisu"), r("sisu"), "") & "").Split(ChrW(2))
            Return 들.Any(Function(x) x.Trim() <> "" AndAlso x.Trim() <> "0")
        Catch
            Return False
        End Try
    End Function

    Private Sub LoadTeachers()
        Dim 명부 = DevExpress.WindowsMailClient.Win.Services.JeondamRosterSync.GetRoster(sido, schoolFull, tyear)
        Dim 한줄 As String = DevExpress.WindowsMailClient.Win.Services.JeondamRosterSync.SyncNames(sido, schoolFull, tyear, 명부)
        ' The empty-roster notice is passed only when the roster is non-null with zero entries.
        LoadTeachersGrid(If((명부 IsNot Nothing AndAlso 명부.Count = 0),
            "전담 명부가 비어 있습니다 — [학반/전담/비교과]에서 먼저 등록하세요.", ""))
        ' Errors from the overlay and the label are swallowed so the snapshot below still runs.
        ' The snapshot must come after the overlay so it reflects the grades shown at open.
        Try
            서버반별시수얹기()
            ShowSaveAudit()
        Catch
        End Try
        열때담당학년기억()
    End Sub

    ''' <summary>
    ''' Clears _열때학년, then stores each slot's checked grades, numbered from 1. An exception midway
    ''' leaves the slots recorded up to that point.
    ''' </summary>
    Private Sub 열때담당학년기억()
        Try
            _열때학년.Clear()
            Dim sv = fpTeacher.ActiveSheet
            For tt = 1 To SLOT_COUNT
                Dim eh As New HashSet(Of Integer)
                For 학년 As Integer = COL_GRADE1 To 18
                    If IsChecked(sv, 슬롯첫행(tt), 학년) Then eh.Add(학년 - COL_GRADE1 + 1)
                Next
                _열때학년(SlotName(tt - 1)) = eh
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' EASYEDU_207NOSRV=1 skips both loads and returns Nothing after the wait. A value of 2 skips
    ''' only the first attempt. Otherwise a failed first load waits two seconds and retries once.
    ''' Each retry appends its time and row count, or 실패, to tmp\srv_retry207.log under the startup
    ''' path, ignoring logging errors.
    ''' </summary>
    Private Function 서버명부읽기재시도() As List(Of Dictionary(Of String, String))
        Dim ns As String = If(Environment.GetEnvironmentVariable("EASYEDU_207NOSRV"), "")
        Dim t = If(ns = "1" OrElse ns = "2", Nothing, EduApiClient.TukTeacherLoad(sido, schoolFull, tyear))
        If t Is Nothing Then
            System.Threading.Thread.Sleep(2000)
            If ns <> "1" Then t = EduApiClient.TukTeacherLoad(sido, schoolFull, tyear)
            Try
                System.IO.Directory.CreateDirectory(System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "tmp"))
                System.IO.File.AppendAllText(System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "tmp", "srv_retry207.log"),
                                      DateTime.Now.ToString("HH:mm:ss ") & "명부 재시도 → " & If(t Is Nothing, "실패", t.Count & "줄") & vbCrLf)
            Catch
            End Try
        End If
        Return t
    End Function

End Class
End Namespace
