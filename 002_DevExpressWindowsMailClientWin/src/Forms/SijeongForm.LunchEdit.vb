' Runs a dialog inside SijeongForm where the lunch start and 5th-period start are edited for every
' class or grade at once. BulkEditState builds one row per entry of Owner.Data.Keys into
' RowsPanel. It keeps StartEdits, EndEdits and LunchBoxes in the same order as those keys, so
' every later lookup goes by position. Each row's RowContext answers combo changes, and the shared
' IsUpdating flag holds back RecalculateAction while code itself writes values. The grade/class
' radios flip UseAlternate and reload the data; CaptureContext saves the window as a PNG and ends
' the process.
Imports System.IO
Imports System.Drawing.Imaging
Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Modules.Sijeong
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms

    Partial Public Class SijeongForm
        Inherits EduXtraForm

#Region "학급별 급식 시각 일괄 편집"

        ' 학급(또는 학년)마다 급식 시작과 5교시 시작 시각을 한 화면에서 고친다.
        Friend NotInheritable Class BulkEditState
            ''' <summary>
            ''' Index i of StartEdits, EndEdits and LunchBoxes belongs to Owner.Data.Keys(i);
            ''' RebuildRows clears and refills all three together, so it must run again whenever the
            ''' keys change.
            ''' </summary>
            Public StartEdits As List(Of TextEdit)
            Public EndEdits As List(Of TextEdit)
            Public LunchBoxes As List(Of ComboBox)
            Public TimeSource As Func(Of Dictionary(Of String, Tuple(Of Integer, Integer, Integer)))
            Public LunchIndexSource As Func(Of Dictionary(Of String, Integer))
            Public WarningLabel As Label
            ''' <summary>
            ''' While True, the EditValueChanged handlers and RowContext.UpdateLunchStart do
            ''' nothing, so bulk writes end in a single RecalculateAction call.
            ''' </summary>
            Public IsUpdating As Boolean
            Public RowsPanel As Panel
            Public HeaderPanel As Panel
            Public ConfigureEdit As TextAction(Of TextEdit)
            Public RecalculateAction As Action
            Public GradeRadio As RadioButton
            Public ModeChangedAction As Action
            Public ClassRadio As RadioButton
            Public FirstLineTimeBox As TextEdit
            Public StartPeriodUpDown As NumericUpDown
            Public SpacingUpDown As NumericUpDown
            ''' <summary>
            ''' Every build and refresh method reads Owner.Data, so Owner must be set before any of
            ''' them runs.
            ''' </summary>
            Public Owner As DialogState

            ''' <summary>
            ''' Copies references only, so the new object works on the same lists, controls and
            ''' delegates as other; Owner is not copied here.
            ''' </summary>
            Public Sub New(ByVal other As BulkEditState)
                If other IsNot Nothing Then
                    StartEdits = other.StartEdits
                    EndEdits = other.EndEdits
                    LunchBoxes = other.LunchBoxes
                    TimeSource = other.TimeSource
                    LunchIndexSource = other.LunchIndexSource
                    WarningLabel = other.WarningLabel
                    IsUpdating = other.IsUpdating
                    RowsPanel = other.RowsPanel
                    HeaderPanel = other.HeaderPanel
                    ConfigureEdit = other.ConfigureEdit
                    RecalculateAction = other.RecalculateAction
                    GradeRadio = other.GradeRadio
                    ModeChangedAction = other.ModeChangedAction
                    ClassRadio = other.ClassRadio
                    FirstLineTimeBox = other.FirstLineTimeBox
                    StartPeriodUpDown = other.StartPeriodUpDown
                    SpacingUpDown = other.SpacingUpDown
                End If
            End Sub

            ' 줄마다 (급식 시작, 급식 길이, 5교시 시작). 못 읽으면 길이는 50분.
            Friend Function BuildTimeRanges() As Dictionary(Of String, Tuple(Of Integer, Integer, Integer))
                Dim 결과 As New Dictionary(Of String, Tuple(Of Integer, Integer, Integer))()
                For 번호 As Integer = 0 To Owner.Data.Keys.Count - 1
                    Dim 시작 As Integer = 학급시정.분(If(StartEdits(번호).EditValue, "").ToString())
                    Dim 끝 As Integer = 학급시정.분(If(EndEdits(번호).EditValue, "").ToString())
                    ' A start below zero or an end not after the start falls back to 50. For
                    ' example, 700 and 760 give (700, 60, 760), but 700 and 690 give (700, 50,
                    ' 690).
                    Dim 길이 As Integer = If(Not (시작 < 0 OrElse 끝 <= 시작), 끝 - 시작, 50)
                    결과(Owner.Data.Keys(번호)) = Tuple.Create(Of Integer, Integer, Integer)(시작, 길이, 끝)
                Next
                Return 결과
            End Function

            ' 줄마다 급식 앞 교시 (3~5).
            Friend Function BuildLunchIndexes() As Dictionary(Of String, Integer)
                Dim 결과 As New Dictionary(Of String, Integer)()
                ' Goes only as far as the shorter of the key list and the combo list.
                ' SelectedIndex 0, 1 and 2 map to periods 3, 4 and 5.
                For 번호 As Integer = 0 To Math.Min(Owner.Data.Keys.Count, LunchBoxes.Count) - 1
                    결과(Owner.Data.Keys(번호)) = LunchBoxes(번호).SelectedIndex + 3
                Next
                Return 결과
            End Function

            Friend Sub RefreshDisplay()
                Dim 시간들 As Dictionary(Of String, Tuple(Of Integer, Integer, Integer)) = TimeSource.Invoke()
                Dim 경고들 As List(Of String)
                For 번호 As Integer = 0 To Owner.Data.Keys.Count - 1
                    ' Throws if TimeSource leaves out a key, so the dictionary must cover every
                    ' entry of Owner.Data.Keys.
                    Dim 시간 As Tuple(Of Integer, Integer, Integer) = 시간들(Owner.Data.Keys(번호))
                    ' The prompt shows start plus length in an empty end box; with a blank end,
                    ' BuildTimeRanges supplies 50, so the suggestion is 50 minutes after the
                    ' start.
                    EndEdits(번호).Properties.NullValuePrompt = If(시간.Item1 < 0, "", 분글(시간.Item1 + 시간.Item2))
                Next
                경고들 = SijeongBulk.살피기(Owner.Data.Owner._줄, Owner.Data.UseAlternate, 시간들, LunchIndexSource.Invoke())
                ' Only the first two warnings are shown, each on its own line with the ⚠ prefix;
                ' an empty list clears the label.
                WarningLabel.Text = If(경고들.Count = 0, "", "⚠ " & String.Join(vbCrLf & "⚠ ", 경고들.Take(2)))
            End Sub

            Friend Sub RebuildRows()
                ' Stays True for the whole rebuild, so the value set on each new box does not
                ' start a recalculation row by row.
                IsUpdating = True
                Dim 옛칸들 As New List(Of Control)(RowsPanel.Controls.Cast(Of Control)())
                Dim 옛글꼴 As New List(Of Font)()
                For Each 옛칸 As Control In 옛칸들
                    ' Collects the fonts of labels and combos that differ from the panel font, so
                    ' they can be disposed after their controls.
                    If (TypeOf 옛칸 Is Label OrElse TypeOf 옛칸 Is ComboBox) AndAlso 옛칸.Font IsNot RowsPanel.Font Then 옛글꼴.Add(옛칸.Font)
                Next
                ' The panel is cleared before its controls are disposed, so nothing disposed is
                ' still hosted in RowsPanel.
                RowsPanel.Controls.Clear()
                For Each 옛칸 As Control In 옛칸들
                    옛칸.Dispose()
                Next
                For Each 글꼴 As Font In 옛글꼴
                    글꼴.Dispose()
                Next
                StartEdits.Clear()
                EndEdits.Clear()
                LunchBoxes.Clear()
                Dim 윗자리 As Integer
                Dim 굵은글꼴 As Font
                For Each 칸 As Control In HeaderPanel.Controls
                    ' The header cell named h0 follows the mode: "학급" when UseAlternate is True,
                    ' otherwise "학년".
                    If 칸.Name = "h0" Then 칸.Text = If(Owner.Data.UseAlternate, "학급", "학년")
                Next
                윗자리 = 위여백
                굵은글꼴 = New Font("맑은 고딕", 10.0F, FontStyle.Bold)
                Dim 줄 As RowContext = Nothing
                For 번호 As Integer = 0 To Owner.Data.Keys.Count - 1
                    줄 = New RowContext(줄)
                    줄.Context = Me
                    Dim 학급 As 학급시정 = Owner.Data.RoomsByKey(Owner.Data.Keys(번호))
                    ' 학년이 바뀌면 가는 선을 긋는다.
                    If 번호 > 0 AndAlso Not (Owner.Data.RoomsByKey(Owner.Data.Keys(번호 - 1)).학년 = 학급.학년) Then
                        ' A 1-pixel-high coloured label draws the rule between grades; adding 6
                        ' pushes the following row below it.
                        RowsPanel.Controls.Add(New Label() With {.Location = New Point(6, 윗자리 - 5), .Size = New Size(800, 1), .BorderStyle = BorderStyle.None, .BackColor = Color.FromArgb(226, 234, 242)})
                        윗자리 += 6
                    End If
                    RowsPanel.Controls.Add(New Label() With {.Text = Owner.Data.Keys(번호), .Location = New Point(왼여백, 윗자리 + 5), .AutoSize = False, .Size = New Size(90, 24), .Font = 굵은글꼴, .ForeColor = Color.FromArgb(28, 79, 128)})
                    줄.LunchPeriodBox = New ComboBox() With {.Location = New Point(COL몇, 윗자리 + 1), .Width = 84, .DropDownStyle = ComboBoxStyle.DropDownList, .Font = New Font("맑은 고딕", 9.5F)}
                    줄.LunchPeriodBox.Items.AddRange(New Object() {"3교시 뒤", "4교시 뒤", "5교시 뒤"})
                    줄.LunchPeriodBox.SelectedIndex = Math.Min(2, Math.Max(0, 학급.급식앞교시 - 3))
                    줄.LunchStartBox = New TextEdit() With {.Location = New Point(COL시작, 윗자리), .Width = 88}
                    ConfigureEdit.Invoke(줄.LunchStartBox)
                    줄.LunchStartBox.EditValue = 학급시정.보기(학급.급식시작)
                    Dim 안내 As New Label() With {.Text = "부터 급식", .Location = New Point(294, 윗자리 + 5), .AutoSize = True, .ForeColor = Color.FromArgb(106, 122, 139)}
                    줄.StartPeriodLabel = New Label() With {.Text = CStr(Math.Min(Math.Max(1, 학급.최대교시), 학급.급식앞교시 + 1)) & "교시 시작", .Location = New Point(380, 윗자리 + 5), .AutoSize = True, .ForeColor = Color.FromArgb(28, 79, 128)}
                    Dim 끝칸 As New TextEdit() With {.Location = New Point(COL오, 윗자리), .Width = 100}
                    ConfigureEdit.Invoke(끝칸)
                    끝칸.Properties.NullValuePromptShowForEmptyValue = True
                    끝칸.EditValue = 학급시정.보기(학급.오교시시작)
                    AddHandler 줄.LunchStartBox.EditValueChanged,
                        Sub()
                            If Not IsUpdating Then RecalculateAction.Invoke()
                        End Sub
                    AddHandler 끝칸.EditValueChanged,
                        Sub()
                            If Not IsUpdating Then RecalculateAction.Invoke()
                        End Sub
                    줄.ClassInfo = 학급
                    ' Attached only after SelectedIndex was set above, so building the row does
                    ' not call UpdateLunchStart and overwrite the stored lunch start.
                    AddHandler 줄.LunchPeriodBox.SelectedIndexChanged, AddressOf 줄.OnLunchPeriodChanged
                    RowsPanel.Controls.AddRange(New Control() {줄.LunchPeriodBox, 줄.LunchStartBox, 안내, 줄.StartPeriodLabel, 끝칸})
                    StartEdits.Add(줄.LunchStartBox)
                    EndEdits.Add(끝칸)
                    LunchBoxes.Add(줄.LunchPeriodBox)
                    윗자리 += 34
                Next
                ' One recalculation after all rows exist replaces the per-row ones that IsUpdating
                ' held back.
                IsUpdating = False
                RecalculateAction.Invoke()
            End Sub

            Friend Sub OnGradeRadioChanged(ByVal sender As Object, ByVal e As EventArgs)
                ApplyGradeMode()
            End Sub

            Friend Sub ApplyGradeMode()
                ' CheckedChanged also fires on the radio that turns off; this guard lets only the
                ' newly checked one act.
                If Not GradeRadio.Checked Then Return
                Owner.Data.UseAlternate = False
                ' Data.Context is invoked after the mode flag changes and before
                ' ModeChangedAction, so the follow-up step sees the new mode.
                Owner.Data.Context.Invoke()
                ModeChangedAction.Invoke()
            End Sub

            Friend Sub OnClassRadioChanged(ByVal sender As Object, ByVal e As EventArgs)
                ApplyClassMode()
            End Sub

            Friend Sub ApplyClassMode()
                If Not ClassRadio.Checked Then Return
                Owner.Data.UseAlternate = True
                Owner.Data.Context.Invoke()
                ModeChangedAction.Invoke()
            End Sub

            Friend Sub OnFillClicked(ByVal sender As Object, ByVal e As EventArgs)
                FillFromFirstLine()
            End Sub

            ' 첫 줄 급식 시각에서 아래 줄들을 차례로 채운다.
            Friend Sub FillFromFirstLine()
                ' A negative result means the first-line time could not be read, and the user is
                ' shown the 1150 example instead.
                Dim 첫시각 As Integer = 학급시정.분(If(FirstLineTimeBox.EditValue, "").ToString())
                If 첫시각 < 0 Then
                    EduMsg.Show(Owner.OwnerForm, "첫 줄 급식 시각을 읽지 못했습니다." & vbCrLf & "1150 처럼 넣어 주십시오.", "한꺼번에 넣기")
                Else
                    IsUpdating = True
                    ' SijeongBulk.죽채우기 returns one start per key, based on the current mode, the
                    ' first time and the chosen start period.
                    Dim 시각들 As Dictionary(Of String, Integer) = SijeongBulk.죽채우기(Owner.Data.Owner._줄, Owner.Data.UseAlternate, 첫시각, CInt(StartPeriodUpDown.Value))
                    For 번호 As Integer = 0 To Owner.Data.Keys.Count - 1
                        Dim 시작 As Integer = 시각들(Owner.Data.Keys(번호))
                        StartEdits(번호).EditValue = 분글(시작)
                        ' Each end is start plus SpacingUpDown: a start of 720 with a spacing of
                        ' 50 gives 770 before formatting.
                        EndEdits(번호).EditValue = 분글(시작 + CInt(SpacingUpDown.Value))
                    Next
                    IsUpdating = False
                    RecalculateAction.Invoke()
                End If
            End Sub
        End Class

        ' 한 줄(학급)의 입력칸들.
        Friend NotInheritable Class RowContext
            Public ClassInfo As 학급시정
            Public LunchPeriodBox As ComboBox
            Public StartPeriodLabel As Label
            Public LunchStartBox As TextEdit
            Public Context As BulkEditState

            ''' <summary>
            ''' Copies the previous row's controls, but not Context; RebuildRows sets Context right
            ''' after creating each row.
            ''' </summary>
            Public Sub New(ByVal other As RowContext)
                If other IsNot Nothing Then
                    ClassInfo = other.ClassInfo
                    LunchPeriodBox = other.LunchPeriodBox
                    StartPeriodLabel = other.StartPeriodLabel
                    LunchStartBox = other.LunchStartBox
                End If
            End Sub

            Friend Sub OnLunchPeriodChanged(ByVal sender As Object, ByVal e As EventArgs)
                UpdateLunchStart()
            End Sub

            ' 급식 앞 교시를 바꾸면 그 교시가 끝나는 시각을 급식 시작으로 넣는다.
            Friend Sub UpdateLunchStart()
                ' Skipped while the shared flag is set, so bulk fills and row building leave the
                ' lunch start alone.
                If Context.IsUpdating Then Return
                ' SelectedIndex + 3 is clamped to 3–5 and then capped by 최대교시. For example, index
                ' 2 gives 5, but with 최대교시 4 it gives 4.
                Dim 교시 As Integer = Math.Min(Math.Max(1, ClassInfo.최대교시), Math.Min(5, Math.Max(3, LunchPeriodBox.SelectedIndex + 3)))
                StartPeriodLabel.Text = CStr(Math.Min(Math.Max(1, ClassInfo.최대교시), 교시 + 1)) & "교시 시작"
                Dim 끝분 As Integer = ClassInfo.교시시각(교시).Item2
                ' The flag is raised around the write so EditValueChanged does not recalculate;
                ' the explicit call below does it once.
                Context.IsUpdating = True
                ' An end minute of zero or less leaves the current start unchanged.
                If 끝분 > 0 Then LunchStartBox.EditValue = 학급시정.보기(학급시정.시각(끝분))
                Context.IsUpdating = False
                Context.RecalculateAction.Invoke()
            End Sub
        End Class

        Friend NotInheritable Class DialogState
            Public OwnerForm As XtraForm
            Public Data As BulkInputState

            Public Sub New(ByVal other As DialogState)
                ' Only OwnerForm is copied; Data must be assigned separately.
                If other IsNot Nothing Then OwnerForm = other.OwnerForm
            End Sub
        End Class

        ' 대화상자를 그림 파일로 남기고 끝낸다.
        Friend NotInheritable Class CaptureContext
            Public CaptureTimer As Timer
            Public Context As BulkEditState

            Public Sub New(ByVal other As CaptureContext)
                If other IsNot Nothing Then CaptureTimer = other.CaptureTimer
            End Sub

            Friend Sub OnCaptureTimerTick(ByVal sender As Object, ByVal e As EventArgs)
                StartCaptureTimer()
            End Sub

            Friend Sub StartCaptureTimer()
                CaptureTimer.Start()
            End Sub

            Friend Sub OnCaptureClicked(ByVal sender As Object, ByVal e As EventArgs)
                CaptureAndExit()
            End Sub

            Friend Sub CaptureAndExit()
                CaptureTimer.Stop()
                Try
                    ' Width and height are raised to at least 1, since Bitmap rejects a zero size.
                    Using 그림 As New Bitmap(Math.Max(1, Context.Owner.OwnerForm.Width), Math.Max(1, Context.Owner.OwnerForm.Height))
                        Using 그래픽 As Graphics = Graphics.FromImage(그림)
                            Dim 핸들 As IntPtr = 그래픽.GetHdc()
                            ' The HDC from GetHdc is passed to PrintWindow with flag 2
                            ' (PW_RENDERFULLCONTENT) and must be released before the bitmap is
                            ' saved.
                            PrintWindow(Context.Owner.OwnerForm.Handle, 핸들, 2UI)
                            그래픽.ReleaseHdc(핸들)
                        End Using
                        그림.Save(Path.Combine(Application.StartupPath, "bulk024.png"), ImageFormat.Png)
                    End Using
                Catch ex As Exception
                End Try
                ' Runs whether or not the capture succeeded, because the Catch ignores any
                ' failure; the process always ends with exit code 0.
                Environment.Exit(0)
            End Sub
        End Class

        Friend NotInheritable Class GradeFillState
            Public Grade As Integer

            Public Sub New(ByVal other As GradeFillState)
                If other IsNot Nothing Then Grade = other.Grade
            End Sub

            ''' <summary>
            ''' Takes a single 학급시정 and returns a Boolean, so it can serve as a filter predicate for
            ''' rooms in the grade stored in Grade.
            ''' </summary>
            Friend Function MatchesGrade(ByVal v As 학급시정) As Boolean
                Return v.학년 = Grade
            End Function
        End Class

        Private Structure 조각
            Public 구분 As String
            Public Row As Integer
            Public 높이 As Integer
        End Structure

#End Region

    End Class

End Namespace
