' Edit a teacher's specialist-subject matrix in a popup and write the result back to the teacher
' grid, and build and refresh the surrounding panels: the results table, the plan and semester
' buttons, and the semester switch. The matrix has one row per subject (at most four), grade
' columns 1 to 6 holding hour combos, column 7 holding a row total and column 8 holding a room.
' ApplyRowValidity rebuilds a row's combos from the subject's standard hours, and RecomputeMatrix
' recalculates totals from the cell text. ApplyMatrix copies the matrix into teacher row `row`,
' stores hours under `slot` in _subjHours, saves the plan and closes the popup. SwitchTo학기
' compares 배정지문 fingerprints against _저장본지문 to detect unsaved edits before changing semester.
Imports System.Drawing
Imports System.Text
Imports System.Windows.Forms
Imports DevExpress.XtraEditors
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam.TeacherMatchRules

Namespace Forms
Partial Public Class JeondamTeacherPoolForm
    Inherits EduXtraForm

    Private Sub OnMatrixAddRow(sender As Object, e As EventArgs)
        Try
            ' Rows are capped at four; the check runs before the row is added, so a fifth press
            ' only shows the message.
            Dim sv As SheetView = fpMatrix.Sheets(0)
            If sv.RowCount >= 4 Then
                EduMsg.Show("전담과목은 최대 4개까지입니다.", "과목 추가", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            ' The flag makes OnMatrixComboClose ignore events while the new row's cells are being
            ' set up, and it is cleared before the totals are recomputed.
            _mtxLoading = True
            sv.RowCount += 1
            Dim ri As Integer = sv.RowCount - 1
            sv.Rows(ri).Height = 40.0F
            SetupSubjCell(sv, ri, "")
            SetupRoomCellMtx(sv, ri, "")
            ApplyRowValidity(ri)
            _mtxLoading = False
            Try
                ' The popup is resized to fit the new row count. A failure here is ignored, so the
                ' row is kept anyway.
                If _popup IsNot Nothing AndAlso Not _popup.IsDisposed Then _popup.Height = 팝업높이(sv.RowCount)
            Catch ex As Exception
            End Try
            RecomputeMatrix()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub OnMatrixCellChanged(sender As Object, e As SheetViewEventArgs)
    End Sub

    Private Sub OnMatrixComboClose(sender As Object, e As EditorNotifyEventArgs)
        If _mtxLoading Then Return
        ' Column 0 is the subject. A new subject changes the allowed hours per grade, so the grade
        ' combos are rebuilt before totals are recomputed. Columns 1 to 6 only change totals.
        If e.Column = 0 Then
            ApplyRowValidity(e.Row)
            RecomputeMatrix()
        ElseIf e.Column >= 1 AndAlso e.Column <= 6 Then
            RecomputeMatrix()
        End If
    End Sub

    ''' <summary>
    ''' Reads the leading digits of a cell's text as a number, so "3시간" gives 3, while "", Nothing
    ''' and "x3" give 0. A digit run too long for Integer fails TryParse and also gives 0.
    ''' </summary>
    Private Shared Function CellNum(v As Object) As Integer
        Dim s As String = If(v, "").ToString().Trim()
        Dim sb As New StringBuilder()
        For Each ch As Char In s
            If Char.IsDigit(ch) Then
                sb.Append(ch)
            Else
                Exit For
            End If
        Next
        Dim n As Integer = 0
        Integer.TryParse(sb.ToString(), n)
        Return Math.Max(0, n)
    End Function

    Private Function MtxSubj(sv As SheetView, ri As Integer) As String
        Return If(sv.Cells(ri, 0).Value, "").ToString().Trim()
    End Function

    ''' <summary>
    ''' Orders by JeondamHoursCalc.SubjectPriority first and falls back to an ordinal-style
    ''' String.Compare on names when priorities are equal.
    ''' </summary>
    Private Sub SortSubj(list As List(Of String))
        If list Is Nothing Then Return
        list.Sort(Function(a As String, b As String)
                      Dim pa As Integer = JeondamHoursCalc.SubjectPriority(a)
                      Dim pb As Integer = JeondamHoursCalc.SubjectPriority(b)
                      If pa <> pb Then
                          Return pa.CompareTo(pb)
                      Else
                          Return String.Compare(a, b)
                      End If
                  End Function)
    End Sub

    ''' <summary>
    ''' Rebuilds the six grade cells of matrix row ri to match the row's subject. A grade whose
    ''' maximum is 0 is locked as an empty text cell. Any other grade gets a combo of "" plus 1..max
    ''' hours, and the current value is clamped into range.
    ''' </summary>
    Private Sub ApplyRowValidity(ri As Integer)
        Try
            Dim sv As SheetView = fpMatrix.Sheets(0)
            Dim subj As String = MtxSubj(sv, ri)
            Dim code As String = SubjectCatalog.NameToCode(If(subj, "").Trim())
            ' Subjects whose catalog code is one of these five are capped at two hours per grade
            ' even when the standard allows more.
            Dim isNonSubj As Boolean = code = "창" OrElse code = "자" OrElse code = "동" OrElse code = "진" OrElse code = "종"
            For gr As Integer = 1 To 6
                Dim std As Integer = If(subj <> "", JeondamHoursCalc.교과표준시수(subj, gr), 0)
                ' For example, a standard of 3 gives a cap of 2 for those codes and 3 otherwise,
                ' and a standard of 0 gives 0 either way, which locks the cell.
                Dim maxH As Integer = If(isNonSubj, Math.Min(std, 2), std)
                Dim cur As Integer = CellNum(sv.Cells(ri, gr).Value)
                If maxH <= 0 Then
                    sv.Cells(ri, gr).CellType = New TextCellType()
                    sv.Cells(ri, gr).Value = ""
                    sv.Cells(ri, gr).Locked = True
                    sv.Cells(ri, gr).BackColor = Color.FromArgb(223, 231, 240)
                Else
                    Dim cb As New ComboBoxCellType()
                    Dim items As New List(Of String) From {""}
                    Dim sel As Integer
                    For n As Integer = 1 To maxH
                        items.Add(CStr(n) & "시간")
                    Next
                    cb.Items = items.ToArray()
                    cb.Editable = False
                    cb.MaxDrop = Math.Max(4, items.Count)
                    sv.Cells(ri, gr).CellType = cb
                    sv.Cells(ri, gr).Locked = False
                    ' A previous value above the new cap is lowered to the cap. For example, 5
                    ' with a cap of 3 becomes "3시간", and a blank or 0 stays blank.
                    sel = If(cur >= 1, Math.Min(cur, maxH), 0)
                    sv.Cells(ri, gr).Value = If(sel >= 1, CStr(sel) & "시간", "")
                    ' The tinted colour marks a chosen value below the cap, such as 2 of 3. Blank
                    ' values and values at the cap get the plain colour.
                    sv.Cells(ri, gr).BackColor = If(sel > 0 AndAlso sel < maxH, Color.FromArgb(255, 246, 224), Color.FromArgb(244, 249, 254))
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Each row total weighs hours by the grade's class count from _classMapCache. A grade missing
    ''' from the map counts 0 classes, so its hours add nothing. For example, 2 hours in grade 3
    ''' with 4 classes adds 8.
    ''' </summary>
    Private Sub RecomputeMatrix()
        Try
            If fpMatrix Is Nothing Then Return
            Dim sv As SheetView = fpMatrix.Sheets(0)
            Dim classMap As Dictionary(Of Integer, Integer) = _classMapCache
            Dim total As Integer = 0
            Dim diff As Integer
            For r As Integer = 0 To sv.RowCount - 1
                Dim subj As String = MtxSubj(sv, r)
                Dim rowSum As Integer = 0
                For gr As Integer = 1 To 6
                    Dim h As Integer = CellNum(sv.Cells(r, gr).Value)
                    If h > 0 AndAlso subj <> "" Then
                        Dim cls As Integer = If(classMap IsNot Nothing AndAlso classMap.ContainsKey(gr), classMap(gr), 0)
                        rowSum += h * cls
                    End If
                Next
                ' Rows without a subject show an empty total and add 0 to the sum.
                sv.Cells(r, 7).Value = If(subj = "", "", CStr(rowSum) & "시간")
                total += rowSum
            Next
            ' The label turns green when the sum equals matrixTarget, orange when it falls short
            ' and red when it exceeds it.
            diff = total - matrixTarget
            If lblMatrixTotal IsNot Nothing Then
                lblMatrixTotal.Text = String.Format("합계 {0}시간", total)
                lblMatrixTotal.ForeColor = If(diff = 0, Color.FromArgb(40, 140, 60), If(diff < 0, Color.FromArgb(200, 120, 20), Color.FromArgb(200, 40, 40)))
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Collects every matrix row that has a subject. If a subject appears twice, the later row's
    ''' hours replace the earlier ones in `hours`.
    ''' </summary>
    Private Sub ApplyMatrix(row As Integer, slot As String)
        Try
            Dim sv As SheetView = fpMatrix.Sheets(0)
            Dim tsv As SheetView = fpTeacher.ActiveSheet
            Dim subjects As New List(Of String)()
            Dim hours As New Dictionary(Of String, Dictionary(Of Integer, Integer))()
            Dim grades As New HashSet(Of Integer)()
            Try
                fpMatrix.Focus()
            Catch ex As Exception
            End Try
            For r As Integer = 0 To sv.RowCount - 1
                Dim subj As String = MtxSubj(sv, r)
                If subj = "" Then Continue For
                Dim gh As New Dictionary(Of Integer, Integer)()
                For gr As Integer = 1 To 6
                    Dim h As Integer = CellNum(sv.Cells(r, gr).Value)
                    If h > 0 Then
                        gh(gr) = h
                        grades.Add(gr)
                    End If
                Next
                If Not subjects.Contains(subj) Then subjects.Add(subj)
                hours(subj) = gh
                ' Room assignments are keyed by slot, a ChrW(2) separator and the subject. An
                ' empty normalised room removes the key.
                Dim room As String = 방정본화(If(sv.Cells(r, 8).Value, "").ToString())
                Dim key As String = slot & ChrW(2) & subj
                If room <> "" Then
                    _방배정(key) = room
                Else
                    _방배정.Remove(key)
                End If
            Next
            ' The load check counts each grade with at least one class, unlike RecomputeMatrix,
            ' which counts 0 for unknown grades. For example, 2 hours in grade 5 with 3 classes
            ' plus 1 hour in grade 6 with 4 classes gives 10.
            Try
                Const 기준시수 As Integer = 25
                If _classMapCache Is Nothing Then _classMapCache = JeondamHoursCalc.학급수맵()
                Dim load As Integer = 0
                For Each kv As KeyValuePair(Of String, Dictionary(Of Integer, Integer)) In hours
                    For Each gkv As KeyValuePair(Of Integer, Integer) In kv.Value
                        Dim cls As Integer = 1
                        If _classMapCache IsNot Nothing AndAlso _classMapCache.ContainsKey(gkv.Key) Then cls = Math.Max(1, _classMapCache(gkv.Key))
                        load += gkv.Value * cls
                    Next
                Next
                If load > 기준시수 Then
                    Dim ans As DialogResult = EduMsg.Show(Me, "기준(" & CStr(기준시수) & "시간)을 넘습니다. 이대로 넣을까요?", Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    ' Declining returns here, before the teacher grid is touched. The room entries
                    ' updated in the loop above stay as written.
                    If ans <> DialogResult.Yes Then Return
                End If
            Catch ex As Exception
            End Try
            ' Teacher columns 6 to 10 hold up to five subject names and are cleared first, so
            ' subjects left over from a longer earlier list disappear.
            For c As Integer = 6 To 10
                tsv.Cells(row, c).Value = Nothing
            Next
            For i As Integer = 0 To Math.Min(subjects.Count - 1, 4)
                tsv.Cells(row, 6 + i).Value = subjects(i)
            Next
            ' The count column never shows fewer than one subject, even when the matrix has none.
            tsv.Cells(row, 4).Value = CStr(Math.Max(1, subjects.Count)) & "과목"
            tsv.Cells(row, 5).Value = String.Join(", ", subjects)
            슬롯줄맞추기(tsv, 행슬롯(row))
            ' Each grade checkbox column is ticked when at least one subject has hours in that
            ' grade.
            For gr As Integer = 1 To 6
                tsv.Cells(row, COL_GRADE1 + gr - 1).Value = grades.Contains(gr)
            Next
            RebuildGradeCombo(row)
            _subjHours(slot) = hours
            RecalcTeacherTime(tsv, row)
            UpdateBalanceStatus(tsv)
            모든슬롯줄맞추기()
            Try
                ' The grid is saved into the selected plan, which is then marked with Set정본안. A
                ' failure here is ignored and the popup still closes.
                JeondamPlanStore.Save안(_sel안, SnapshotFromGrid())
                JeondamPlanStore.Set정본안(_sel안)
            Catch ex As Exception
            End Try
            ClosePopup()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The region is applied once at once and then reapplied on every Resize. The border is drawn
    ''' on Paint, and the form's handlers keep the context alive.
    ''' </summary>
    Private Shared Sub RoundPopup(frm As Form)
        Dim ctx As New PopupRoundContext()
        ctx.TargetForm = frm
        ctx.Callback = New UiCallback(AddressOf ctx.ApplyRoundedRegion)
        ctx.Callback.Invoke()
        AddHandler ctx.TargetForm.Resize, AddressOf ctx.HandleCallbackEvent
        AddHandler ctx.TargetForm.Paint, AddressOf ctx.PaintBorder
    End Sub

    ''' <summary>
    ''' Only teacher rows 1 to 20 and the grade columns up to 18 react. Editing is blocked while
    ''' _suppressGrid or _보기만 is set.
    ''' </summary>
    Private Sub OnGridButtonClicked(sender As Object, e As EditorNotifyEventArgs)
        If _suppressGrid OrElse _보기만 Then Return
        If e.Row < 1 OrElse e.Row > 20 Then Return
        If e.Column >= COL_GRADE1 AndAlso e.Column <= 18 Then
            RebuildGradeCombo(e.Row)
            RecalcTeacherTime(fpTeacher.ActiveSheet, e.Row)
            UpdateBalanceStatus(fpTeacher.ActiveSheet)
        End If
    End Sub

    ''' <summary>
    ''' Runs once: an existing resultPanel returns straight away. midBar is docked at the top of the
    ''' bottom result panel and lays itself out again on every resize.
    ''' </summary>
    Private Sub Build결과패널()
        Try
            If resultPanel IsNot Nothing Then Return
            resultPanel = New Panel() With {.Dock = DockStyle.Bottom, .Height = 72, .BackColor = Color.FromArgb(246, 249, 252), .Padding = New System.Windows.Forms.Padding(8, 4, 8, 6)}
            midBar = New Panel() With {.Dock = DockStyle.Top, .Height = 62, .BackColor = Color.FromArgb(238, 242, 247)}
            AddHandler midBar.Resize, Sub(sm As Object, em As EventArgs)
                                          LayoutMidBar()
                                      End Sub
            ' The marquee bar and the completion label start hidden and are docked to the bottom
            ' of midBar.
            progressAI = New ProgressBar() With {.Dock = DockStyle.Bottom, .Height = 6, .Style = ProgressBarStyle.Marquee, .MarqueeAnimationSpeed = 25, .Visible = False}
            midBar.Controls.Add(progressAI)
            lblAIDone = New Label() With {.Dock = DockStyle.Bottom, .Height = 24, .Visible = False, .TextAlign = ContentAlignment.MiddleCenter, .Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold), .ForeColor = Color.FromArgb(21, 115, 71), .BackColor = Color.FromArgb(226, 246, 235)}
            midBar.Controls.Add(lblAIDone)
            resultPanel.Controls.Add(midBar)
            MyBase.Controls.Add(resultPanel)
            resultPanel.BringToFront()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The results table has three rows per grade column: the weekly figure, the specialist hours
    ''' and the homeroom figure. When a grade has no homeroom entry, the homeroom figure falls back
    ''' to the weekly figure.
    ''' </summary>
    Private Sub UpdateResultPanel()
        Try
            If dgvResult Is Nothing Then Return
            Dim allocs As List(Of JeondamHoursCalc.TeacherAlloc) = SnapshotFromGrid()
            Dim jeondam As Dictionary(Of Integer, Integer) = JeondamHoursCalc.전담시수맵(allocs)
            Dim homeroom As Dictionary(Of Integer, Double) = JeondamHoursCalc.담임실수업맵(allocs)
            Dim classMap As Dictionary(Of Integer, Integer) = _classMapCache
            Dim minV As Double = Double.MaxValue
            Dim maxV As Double = Double.MinValue
            For gr As Integer = 1 To 6
                Dim active As Boolean = classMap IsNot Nothing AndAlso classMap.ContainsKey(gr) AndAlso classMap(gr) > 0
                ' The yearly figure from 연간수업시수 is divided by 34.0 and shown with one decimal.
                Dim weekly As Double = JeondamHoursCalc.연간수업시수(gr) / 34.0
                Dim jd As Integer = If(jeondam.ContainsKey(gr), jeondam(gr), 0)
                Dim hr As Double = If(homeroom.ContainsKey(gr), homeroom(gr), weekly)
                dgvResult.Rows(0).Cells(gr).Value = weekly.ToString("0.0")
                dgvResult.Rows(1).Cells(gr).Value = jd.ToString()
                dgvResult.Rows(2).Cells(gr).Value = hr.ToString("0.0")
                ' Only grades with a positive class count feed the minimum and maximum, so
                ' inactive grades never affect the colours or the spread.
                If active Then
                    If hr < minV Then minV = hr
                    If hr > maxV Then maxV = hr
                End If
            Next
            ' If no grade is active, maxV stays at Double.MinValue and the colouring and spread
            ' are skipped.
            If maxV > Double.MinValue Then
                Dim spread As Double
                For gr As Integer = 1 To 6
                    Dim active As Boolean = classMap IsNot Nothing AndAlso classMap.ContainsKey(gr) AndAlso classMap(gr) > 0
                    Dim cell As DataGridViewCell = dgvResult.Rows(2).Cells(gr)
                    Dim v As Double = 0
                    ' The values are read back from the one-decimal text, so the 0.05 tolerance
                    ' lets rounded values still match the minimum or maximum.
                    Double.TryParse(If(cell.Value, "0").ToString(), v)
                    If Not active Then
                        cell.Style.ForeColor = Color.Silver
                    ElseIf v >= maxV - 0.05 Then
                        cell.Style.ForeColor = Color.FromArgb(200, 40, 40)
                    ElseIf v <= minV + 0.05 Then
                        cell.Style.ForeColor = Color.FromArgb(40, 90, 190)
                    Else
                        cell.Style.ForeColor = Color.FromArgb(60, 70, 90)
                    End If
                Next
                ' For example, active values of 20.5, 21.0 and 22.3 give a spread of 1.8, shown in
                ' red. A spread of 1.0 or less is shown in green.
                spread = maxV - minV
                dgvResult.Rows(2).Cells(7).Value = spread.ToString("0.0")
                dgvResult.Rows(2).Cells(7).Style.ForeColor = If(spread <= 1.0, Color.FromArgb(40, 140, 60), Color.FromArgb(200, 40, 40))
                dgvResult.Rows(0).Cells(7).Value = ""
                dgvResult.Rows(1).Cells(7).Value = ""
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs once: an existing btn안(1) returns straight away. Before the bar is built, a stored plan
    ''' numbered above three is moved into plan 3.
    ''' </summary>
    Private Sub Build배정안Bar()
        Try
            Const 안수 As Integer = 3
            If btn안(1) IsNot Nothing Then Return
            _sel안 = JeondamPlanStore.Get정본안()
            Dim host As Control
            Dim topHost As Control
            Try
                Dim has3 As Boolean = JeondamPlanStore.Has안(안수)
                Dim src As Integer = 0
                ' Source choice: a selected plan above 3 wins. Otherwise, when plan 3 is missing,
                ' the first of plans 4 and 5 that exists is used. For example, selecting plan 5
                ' copies it into plan 3 and selects plan 3.
                If _sel안 > 안수 Then
                    src = _sel안
                ElseIf Not has3 Then
                    For p As Integer = 4 To 5
                        If JeondamPlanStore.Has안(p) Then
                            src = p
                            Exit For
                        End If
                    Next
                End If
                If src > 안수 Then
                    Dim plan As List(Of JeondamHoursCalc.TeacherAlloc) = JeondamPlanStore.Load안(src)
                    If plan IsNot Nothing AndAlso plan.Count > 0 Then
                        JeondamPlanStore.Save안(안수, plan)
                        Try
                            lblStatus.Text = "배정안이 셋으로 줄어, 쓰시던 안" & CStr(src) & "을 **안" & CStr(안수) & "**로 옮겼습니다."
                        Catch ex As Exception
                        End Try
                    End If
                    _sel안 = 안수
                    JeondamPlanStore.Set정본안(_sel안)
                ElseIf _sel안 > 안수 Then
                    _sel안 = 안수
                    JeondamPlanStore.Set정본안(_sel안)
                End If
            Catch ex As Exception
            End Try
            ' The plan buttons go on midBar when it exists, otherwise on footerPanel. The semester
            ' buttons prefer headerPanel.
            host = If(midBar IsNot Nothing, midBar, footerPanel)
            topHost = If(headerPanel IsNot Nothing, headerPanel, host)
            For n As Integer = 1 To 2
                Dim b As New Button() With {.Text = CStr(n) & "학기", .Tag = n, .Size = New Size(56, 30), .FlatStyle = FlatStyle.Flat, .Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold), .Cursor = Cursors.Hand}
                b.FlatAppearance.BorderSize = 1
                AddHandler b.Click, Sub(sn As Object, ev As EventArgs)
                                        ' The button's Tag holds the semester number, and the
                                        ' handler reads it back to build the semester text.
                                        SwitchTo학기(CStr(CInt(DirectCast(sn, Button).Tag)) & "학기")
                                    End Sub
                topHost.Controls.Add(b)
                b.BringToFront()
                btn학기(n) = b
            Next
            PositionRightControls()
            _lbl배정안 = New Label() With {.Text = "배정안", .AutoSize = True, .Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold), .ForeColor = Color.FromArgb(60, 70, 90)}
            host.Controls.Add(_lbl배정안)
            _lbl배정안.BringToFront()
            ' btn안 and btn학기 are filled from index 1, matching the plan and semester numbers.
            For q As Integer = 1 To 안수
                Dim b As New Button() With {.Text = "안" & CStr(q), .Tag = q, .Size = New Size(50, 30), .FlatStyle = FlatStyle.Flat, .Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold), .Cursor = Cursors.Hand}
                b.FlatAppearance.BorderSize = 1
                AddHandler b.Click, Sub(sn As Object, ev As EventArgs)
                                        SwitchTo안(CInt(DirectCast(sn, Button).Tag))
                                    End Sub
                host.Controls.Add(b)
                b.BringToFront()
                btn안(q) = b
            Next
            _lblJeongbon = New Label() With {.AutoSize = True, .Font = New Font("맑은 고딕", 8.5F, FontStyle.Bold), .ForeColor = Color.FromArgb(47, 111, 180)}
            host.Controls.Add(_lblJeongbon)
            _lblJeongbon.BringToFront()
            UpdateSelAnLook()
        Catch ex As Exception
        End Try
    End Sub

    Private Function 스냅지문() As String
        Return 배정지문(SnapshotFromGrid())
    End Function

    ''' <summary>
    ''' Builds a text fingerprint of each allocation, made of slot, name and every hour triple. Two
    ''' snapshots with equal strings are treated as unchanged. A null list or any exception gives
    ''' "".
    ''' </summary>
    Private Function 배정지문(list As List(Of JeondamHoursCalc.TeacherAlloc)) As String
        Try
            If list Is Nothing Then Return ""
            Dim sb As New StringBuilder()
            For Each t As JeondamHoursCalc.TeacherAlloc In list
                sb.Append(If(t.Slot, "")).Append("/").Append(If(t.Name, "")).Append("|")
                For Each tr As Tuple(Of String, Integer, Integer) In t.GetHourTriples()
                    sb.Append(tr.Item1).Append(":").Append(tr.Item2).Append(":").Append(tr.Item3).Append(",")
                Next
                sb.Append(";")
            Next
            Return sb.ToString()
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Switching to the semester already shown does nothing. Otherwise the user is asked about
    ''' unsaved edits before the switch.
    ''' </summary>
    Private Sub SwitchTo학기(hk As String)
        Try
            If JeondamPlanStore.학기 = hk Then Return
            ' A grid edit counts as unsaved only once a baseline fingerprint exists. Pending 비교과
            ' edits count in every case.
            If (_저장본지문 <> "" AndAlso 스냅지문() <> _저장본지문) OrElse _비교과고침.Count > 0 Then
                Dim ans As DialogResult = EduMsg.Show("고친 것을 저장하고 " & hk & "로 갈까요?", "전담/비교과 시간배당", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If ans = DialogResult.Cancel Then Return
                If ans = DialogResult.Yes Then
                    btnSave_Click(Nothing, Nothing)
                    ' After a Yes, the save is checked by comparing fingerprints again, and the
                    ' switch stops if anything is still unsaved. A No continues without saving.
                    If 스냅지문() <> _저장본지문 OrElse _비교과고침.Count > 0 Then Return
                End If
            End If
            ' The current grid is stored into the selected plan before the semester changes,
            ' except in view-only mode.
            If _보는것 = "안" AndAlso Not _보기만 Then JeondamPlanStore.Save안(_sel안, SnapshotFromGrid())
            JeondamPlanStore.학기 = hk
            ' The selected plan is reread for the new semester before the teachers are reloaded.
            _sel안 = JeondamPlanStore.Get정본안()
            LoadTeachers()
            lblStatus.Text = hk & " 서버 배당을 폈습니다" & If(JeondamPlanStore.Has안(_sel안), " (이 PC 안" & CStr(_sel안) & "은 [안" & CStr(_sel안) & "]으로)", "")
            UpdateSelAnLook()
        Catch ex As Exception
        End Try
        ' Each refresh sits in its own Try, so one failing panel does not stop the rest.
        Try
            비교과구역채우기()
        Catch ex As Exception
        End Try
        Try
            우측요약갱신()
        Catch ex As Exception
        End Try
        _타학기캐시키 = Nothing
        Try
            아래요약채우기()
        Catch ex As Exception
        End Try
        Try
            학기다름배지갱신()
        Catch ex As Exception
        End Try
        제목학기표시()
        ' The new semester's grid becomes the baseline for the next unsaved-edit check.
        _저장본지문 = 스냅지문()
    End Sub

End Class
End Namespace
