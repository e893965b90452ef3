' Builds and drives the subject-assignment picker of the specialist curriculum form. It works out
' which subject, grade and class entries the teacher covers in a semester, fills the subject combo
' with them, and switches the edited subject or semester. LoadAssignmentsFor tries server plan
' rows, a stored timetable JSON, a local base timetable and server teacher rows in turn, stopping
' at the first source that yields anything, and caches the result per semester key.
' RebuildAssignCombo and OnSubjectChanged pass the chosen entry to ApplySelectedAssign, which sets
' the shared current subject, grade and class fields that LoadSubjectData is then called with. The
' isLoading flag mutes change handlers during programmatic updates, and isDirty drives the save
' prompts before a switch.
Imports System.Drawing.Drawing2D
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class JeondamCurriculumForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Once _teacherId is non-empty this returns at once. With the server API off, an empty name,
    ''' no match or any exception, the id stays empty, so a later call tries again.
    ''' </summary>
    Private Sub EnsureTeacherId()
        If _teacherId <> "" Then Return
        Try
            If Not EduApiClient.UseServerApi() Then Return
            ' A name override takes precedence over the global teacher setting, and a null setting
            ' counts as empty.
            Dim tn As String = If(_teacherNameOverride <> "", _teacherNameOverride, If(AppSettings.gTeacher, "").Trim())
            If tn = "" Then Return
            ' Rows are matched on the exact trimmed name for the current city, school and year.
            ' The first match wins and its trimmed id is kept.
            Dim rows = EduApiClient.TukTeacherLoad(If(AppSettings.gCity, ""), SchoolFull(), tyear)
            If rows IsNot Nothing Then
                For Each r In rows
                    Dim name As String = If(r.ContainsKey("name"), r("name"), "").Trim()
                    If name = tn Then
                        _teacherId = If(r.ContainsKey("id"), r("id"), "").Trim()
                        Exit For
                    End If
                Next
            End If
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Returns the teacher's assignments for semester key hk, deduplicated on Code, Grade and Ban.
    ''' Each source below runs only when every earlier one produced nothing, and exceptions inside a
    ''' source are swallowed so the next one is tried.
    ''' </summary>
    Private Function LoadAssignmentsFor(hk As String) As List(Of Assign)
        Dim cached As List(Of Assign) = Nothing
        ' Any cached list is returned as it is, including an earlier fallback result, so later
        ' calls for the same key do not query any source again.
        If _assignsBySem.TryGetValue(hk, cached) Then Return cached
        Dim result As New List(Of Assign)
        ' === 원격 경로: /tuk-plan 우선 ===
        Try
            If EduApiClient.UseServerApi() Then
                ' This source needs the teacher id. EnsureTeacherId is also what sets the id that
                ' the last server source depends on.
                EnsureTeacherId()
                If _teacherId <> "" Then
                    Dim rows = EduApiClient.TukPlanLoad(If(AppSettings.gCity, ""), SchoolFull(), tyear, hk, _teacherId)
                    If rows IsNot Nothing Then
                        For Each r In rows
                            Dim nm As String = If(r.ContainsKey("subject"), r("subject"), "").Trim()
                            Dim g As Integer = FirstInt(If(r.ContainsKey("grade"), r("grade"), ""))
                            Dim b As Integer = FirstInt(If(r.ContainsKey("cls"), r("cls"), ""))
                            ' Rows without a subject or with a grade outside 1 to 6 are dropped.
                            ' The class number is not checked here, so class 0 can come through.
                            If nm = "" OrElse g < 1 OrElse g > 6 Then Continue For
                            ' The code is the subject's first character, e.g. "음악" gets code "음".
                            ' A second subject with the same first character, grade and class is
                            ' skipped by the duplicate test.
                            Dim code As String = nm.Substring(0, 1)
                            Dim tplCode = code, tplGrade = g, tplBan = b
                            If result.Any(Function(a) a.Code = tplCode AndAlso a.Grade = tplGrade AndAlso a.Ban = tplBan) Then Continue For
                            result.Add(New Assign() With {.Code = code, .[Name] = nm, .Grade = g, .Ban = b, .Caption = MakeCaption(code, g, b)})
                        Next
                    End If
                End If
            End If
        Catch
        End Try
        ' The second source reads weeks from the stored timetable JSON. A null value or a string
        ' shorter than 20 characters is treated as absent.
        If result.Count = 0 Then
            Try
                Dim tn As String = If(AppSettings.gTeacher, "").Trim()
                Dim json As String = If(tn <> "", EasyEduDb.GetJeondamTeacher(tn, hk, tyear), "")
                If Not String.IsNullOrEmpty(json) AndAlso json.Length >= 20 Then
                    For Each w In Modules.YearTime.YearGridDbReader.ReadWeeksFromJson(json, thak, tyear, hk)
                        ' Every week is scanned as a fixed 6 by 10 grid. Blank cells and cells
                        ' tagged holiday, vacation or bigyo are ignored.
                        For c As Integer = 0 To 5
                            For r As Integer = 0 To 9
                                Dim v As String = If(w.Cells(c, r), "").Trim()
                                If v = "" Then Continue For
                                Dim tag As String = If(w.Tags(c, r), "")
                                If tag = "holiday" OrElse tag = "vacation" OrElse tag = "bigyo" Then Continue For
                                ' A cell may hold several entries on separate lines.
                                ' JeondamCell.Split divides each entry into a subject part and a
                                ' class part, and both must be non-empty.
                                For Each tok In v.Split(New String() {vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
                                    Dim ssub As String = "", scls As String = ""
                                    JeondamCell.Split(tok, ssub, scls)
                                    If ssub = "" OrElse scls = "" Then Continue For
                                    Dim code As String = ssub.Substring(0, 1)
                                    ' The class part must have exactly two dash-separated pieces.
                                    ' "3-2" gives grade 3, class 2, while "3" or "3-2-1" is
                                    ' skipped, and the class must be at least 1.
                                    Dim gb = scls.Split("-"c)
                                    If gb.Length <> 2 Then Continue For
                                    Dim g As Integer = FirstInt(gb(0))
                                    Dim b As Integer = FirstInt(gb(1))
                                    If g < 1 OrElse g > 6 OrElse b < 1 Then Continue For
                                    Dim tplCode = code, tplGrade = g, tplBan = b
                                    If result.Any(Function(a) a.Code = tplCode AndAlso a.Grade = tplGrade AndAlso a.Ban = tplBan) Then Continue For
                                    Dim nm As String = code
                                    ' The display name comes from the first jeondamSubjects entry
                                    ' with the same code, with spaces removed. When nothing
                                    ' matches, the code itself is used.
                                    For Each e In jeondamSubjects
                                        If e(0) = code Then nm = e(1).Replace(" ", "") : Exit For
                                    Next
                                    result.Add(New Assign() With {.Code = code, .[Name] = nm, .Grade = g, .Ban = b, .Caption = MakeCaption(code, g, b)})
                                Next
                            Next
                        Next
                    Next
                End If
            Catch
            End Try
        End If
        ' The third source reads rows of the local base timetable. The target grade and class
        ' columns are optional and count as 0 when missing, and a grade of 0 discards the row.
        If result.Count = 0 Then
            Try
                Dim tn As String = If(AppSettings.gTeacher, "").Trim()
                If tn <> "" Then
                    Dim dt = EasyEduDb.Get전담교사기본시간표(tn, hk, tyear)
                    If dt IsNot Nothing Then
                        For Each r As DataRow In dt.Rows
                            Dim sn As String = If(r("과목"), "").ToString().Trim()
                            Dim grade As Integer = If(dt.Columns.Contains("대상학년"), FirstInt(r("대상학년").ToString()), 0)
                            Dim ban As Integer = If(dt.Columns.Contains("대상반"), FirstInt(r("대상반").ToString()), 0)
                            If sn = "" OrElse grade < 1 OrElse grade > 6 Then Continue For
                            Dim code As String = sn.Substring(0, 1)
                            Dim rg As Integer = grade, rb As Integer = ban
                            If result.Any(Function(z) z.Code = code AndAlso z.Grade = rg AndAlso z.Ban = rb) Then Continue For
                            result.Add(New Assign() With {.Code = code, .[Name] = sn, .Grade = grade, .Ban = ban, .Caption = MakeCaption(code, grade, ban)})
                        Next
                    End If
                End If
            Catch
            End Try
        End If
        ' The last source runs only when the server API is on and a teacher id was resolved
        ' earlier. It adds class-0 entries for each grade in the row's comma-separated grade list.
        If result.Count = 0 Then
            Try
                If EduApiClient.UseServerApi() AndAlso _teacherId <> "" Then
                    Dim t2 = EduApiClient.TukTeacher2Load(If(AppSettings.gCity, ""), SchoolFull(), tyear, hk)
                    If t2 IsNot Nothing AndAlso t2.Item2 IsNot Nothing Then
                        For Each paRow In t2.Item2
                            Dim num As Integer = 0, styped As String = If(paRow.ContainsKey("num"), If(paRow("num"), ""), "")
                            If Not Integer.TryParse(styped, num) Then Continue For
                            ' Only a num that parses and is odd between 3 and 41 passes, e.g. 5 or
                            ' 41 pass while 4, 43 or a blank are skipped. The row id must also
                            ' equal the teacher id.
                            If num < 3 OrElse num > 41 OrElse num Mod 2 = 0 Then Continue For
                            If (If(paRow.ContainsKey("id"), If(paRow("id"), "").Trim(), "")) <> _teacherId Then Continue For
                            Dim sName As String = If(paRow.ContainsKey("subject"), If(paRow("subject"), "").Trim(), "")
                            If sName = "" Then Continue For
                            Dim sCode As String = sName.Substring(0, 1)
                            For Each g In (If(paRow.ContainsKey("grade"), If(paRow("grade"), ""), "")).Split(","c)
                                Dim gi As Integer = FirstInt(g)
                                If gi < 1 OrElse gi > 6 Then Continue For
                                If result.Any(Function(x) x.Code = sCode AndAlso x.Grade = gi AndAlso x.Ban = 0) Then Continue For
                                result.Add(New Assign() With {.Code = sCode, .[Name] = sName.Replace(" ", ""), .Grade = gi, .Ban = 0, .Caption = MakeCaption(sCode, gi, 0)})
                            Next
                        Next
                    End If
                End If
            Catch
            End Try
        End If
        ' Entries are sorted ordinally by code, then grade, then class, so the combo order is the
        ' same whichever source filled the list.
        result = result.OrderBy(Function(a) a.Code, StringComparer.Ordinal).ThenBy(Function(a) a.Grade).ThenBy(Function(a) a.Ban).ToList()
        ' When no source yields anything, every jeondamSubjects entry is offered for the current
        ' grade thak with class 0. This fallback is cached like any other result.
        If result.Count = 0 Then
            For Each e In jeondamSubjects
                result.Add(New Assign() With {.Code = e(0), .[Name] = e(1).Replace(" ", ""), .Grade = thak, .Ban = 0, .Caption = MakeCaption(e(0), thak, 0)})
            Next
        End If
        _assignsBySem(hk) = result
        Return result
    End Function

    ''' <summary>
    ''' Refills _assigns and the combo for the current semester, then reselects the entry matching
    ''' the given code, grade and class. A keepBan of 0 accepts any class, and with no match the
    ''' first entry is chosen.
    ''' </summary>
    Private Sub RebuildAssignCombo(keepCode As String, keepGrade As Integer, keepBan As Integer)
        ' Any semester text containing "2" maps to the second-semester key, and everything else
        ' maps to the first.
        Dim semKey As String = If(hakki.Contains("2"), "2학기", "1학기")
        Dim assigns = LoadAssignmentsFor(semKey)
        _assigns.Clear()
        _assigns.AddRange(assigns)
        Try
            cboSubject.Properties.Items.Clear()
            For Each a In _assigns : cboSubject.Properties.Items.Add(a.Caption) : Next
            If _assigns.Count = 0 Then Return
            Dim idx As Integer = 0
            For i As Integer = 0 To _assigns.Count - 1
                If _assigns(i).Code = keepCode AndAlso _assigns(i).Grade = keepGrade AndAlso (_assigns(i).Ban = keepBan OrElse keepBan = 0) Then
                    idx = i
                    Exit For
                End If
            Next
            ' OnSemesterClick sets isLoading before calling here, so this selection change returns
            ' early in OnSubjectChanged without a save prompt.
            cboSubject.SelectedIndex = idx
            ' The entry is applied directly because OnSubjectChanged skips its own work while
            ' isLoading is set.
            ApplySelectedAssign(idx)
            _lastAssignIdx = idx
        Catch
        End Try
    End Sub

    Private Sub ApplySelectedAssign(idx As Integer)
        ' An out-of-range index leaves the current subject untouched.
        If idx < 0 OrElse idx >= _assigns.Count Then Return
        Dim a = _assigns(idx)
        currentSubject = a.Code
        currentSubjectName = a.[Name]
        ' The form's grade follows the selected entry, and that grade is what the empty-data
        ' fallback in LoadAssignmentsFor uses.
        thak = a.Grade
        currentBan = a.Ban
    End Sub

    Private Sub OnFormLoadStyle(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            For Each c As Control In New Control() {btn입력, btn삭제, btn저장적용}
                RoundControl(c, 8)
            Next
            For Each c As Control In New Control() {btn증배, btn감축, btn되살리기, btn되살리기우,
                                                  btnFontDown, btnFontUp,
                                                  btn1학기, btn2학기, btn다른학교, btn과목공유,
                                                  btn검인정설정, btn12학기, btn출력, btn차시정렬}
                RoundControl(c, 8)
            Next
            ' Only the simple buttons already in flowUnits at load time get the smaller radius of
            ' 6.
            For Each c As Control In flowUnits.Controls
                If TypeOf c Is DevExpress.XtraEditors.SimpleButton Then RoundControl(c, 6)
            Next
        Catch
        End Try
        ' Each step has its own Try, so a failure in one does not skip the ones after it.
        Try
            Me.MinimumSize = New Size(1290, 700)
        Catch
        End Try
        Try
            LoadGridZoom()
        Catch
        End Try
        Try
            UpdateUndoLabel()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Clips the control to a rounded rectangle sized from its current Width and Height, and the
    ''' shape is not recalculated on a later resize. Controls 4 pixels or smaller on either side are
    ''' left alone.
    ''' </summary>
    Private Sub RoundControl(c As Control, radius As Integer)
        Try
            If c Is Nothing OrElse c.Width <= 4 OrElse c.Height <= 4 Then Return
            ' The arc diameter is twice the radius, capped by the shorter side. A 120 by 30 button
            ' with radius 8 gets d = 16, and a 10-pixel-high one gets d = 10.
            Dim d As Integer = Math.Min(radius * 2, Math.Min(c.Width, c.Height))
            Using path As New GraphicsPath()
            ' The arcs run clockwise from the top-left corner, and the -1 offsets keep the right
            ' and bottom arcs inside the last pixel column and row.
            path.AddArc(0, 0, d, d, 180.0F, 90.0F)
            path.AddArc(c.Width - d - 1, 0, d, d, 270.0F, 90.0F)
            path.AddArc(c.Width - d - 1, c.Height - d - 1, d, d, 0.0F, 90.0F)
            path.AddArc(0, c.Height - d - 1, d, d, 90.0F, 90.0F)
            path.CloseFigure()
            ' The previous region is disposed only after the new one is assigned, so the control
            ' never holds a disposed region.
            Dim oldRegion As Region = c.Region
            c.Region = New Region(path)
            If oldRegion IsNot Nothing Then oldRegion.Dispose()
            End Using
        Catch
        End Try
    End Sub

    Private Sub OnSubjectChanged(sender As Object, e As EventArgs) Handles cboSubject.SelectedIndexChanged
        ' Programmatic selection changes made under isLoading are ignored.
        If isLoading Then Return
        Dim idx As Integer = cboSubject.SelectedIndex
        If idx < 0 OrElse idx >= _assigns.Count Then Return

        If isDirty Then
            Dim r = EduMsg.Show("'" & currentSubjectName & " " & thak & "학년'의 바뀐 내용을 저장하시겠습니까?",
                             "전담 교육과정 편집", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            If r = DialogResult.Cancel Then
                ' Cancel puts the combo back on the previous entry with isLoading set, so this
                ' handler does not run again for the revert.
                isLoading = True : cboSubject.SelectedIndex = _lastAssignIdx : isLoading = False
                Return
            End If
            ' Yes saves while currentSubject still names the old subject, because the new
            ' selection is applied only afterwards. No drops the edits.
            If r = DialogResult.Yes Then OnSave(Nothing, Nothing)
        End If

        _lastAssignIdx = idx
        ' Loading runs under isLoading, so the spread changes it causes do not mark the form dirty
        ' through OnSpreadChanged.
        isLoading = True
        ApplySelectedAssign(idx)
        LoadSubjectData(currentSubject)
        isLoading = False
        UpdateHeader()
    End Sub

    Private Sub OnSemesterClick(sender As Object, e As EventArgs) Handles btn1학기.Click, btn2학기.Click
        ' Any sender other than the second-semester button means the first semester, and clicking
        ' the semester that is already active does nothing.
        Dim newHk As String = If(sender Is btn2학기, "2학기", "1학기")
        If newHk = hakki Then Return

        If isDirty Then
            Dim r = EduMsg.Show("바뀐 내용을 저장하시겠습니까?",
                             "학기 전환", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            ' Cancel leaves everything as it was, since hakki has not been changed yet.
            If r = DialogResult.Cancel Then Return
            If r = DialogResult.Yes Then OnSave(Nothing, Nothing)
        End If

        ' hakki must be set before RebuildAssignCombo, which derives its cache key from it. The
        ' current code, grade and class are passed so the same entry stays selected when the new
        ' semester has it.
        hakki = newHk
        isLoading = True
        RebuildAssignCombo(currentSubject, thak, currentBan)
        LoadSubjectData(currentSubject)
        isLoading = False

        UpdateSemesterButtons()
        UpdateHeader()
    End Sub

    Private Sub UpdateSemesterButtons()
        학기단추칠하기(hakki, btn1학기, btn2학기)
    End Sub

    ' 학기 단추 색 — 고른 학기 단추는 파란 바탕·흰 글자, 나머지는 반대. 교육과정 편집 창(연간 단추 포함)도 같이 쓴다.
    Friend Shared Sub 학기단추칠하기(hakki As String, btn1 As DevExpress.XtraEditors.SimpleButton, btn2 As DevExpress.XtraEditors.SimpleButton, Optional btnYear As DevExpress.XtraEditors.SimpleButton = Nothing)
        Try
            ' The active semester button is filled blue with white text, and the other buttons use
            ' the inverse colours.
            Dim yearActive As Boolean = btnYear IsNot Nothing AndAlso hakki = "연간"
            ' Without a year button, "연간" cannot be active and the "2" test then lights the first
            ' button. "2학기" lights the second.
            Dim firstActive As Boolean = Not yearActive AndAlso Not hakki.Contains("2")
            For Each p In {Tuple.Create(btn1, firstActive), Tuple.Create(btn2, Not yearActive AndAlso Not firstActive), Tuple.Create(btnYear, yearActive)}
                ' btnYear defaults to Nothing and is skipped here, as is any other null button.
                If p.Item1 Is Nothing Then Continue For
                p.Item1.Appearance.BackColor = If(p.Item2, Color.FromArgb(47, 111, 180), Color.White)
                p.Item1.Appearance.ForeColor = If(p.Item2, Color.White, Color.FromArgb(47, 111, 180))
            Next
        Catch
        End Try
    End Sub

    Private Sub OnSpreadChanged(sender As Object, e As FarPoint.Win.Spread.ChangeEventArgs) Handles fpSpread.Change
        ' Only edits made outside isLoading count as unsaved changes.
        If isLoading Then Return
        isDirty = True
    End Sub

End Class
End Namespace
