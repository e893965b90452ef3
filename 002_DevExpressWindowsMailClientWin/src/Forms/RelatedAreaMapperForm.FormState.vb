' Holds the persisted state of the related-area mapping form: it filters rows of the add sheet,
' guards closing when curriculum edits are unsaved, and keeps checkbox states and window bounds in
' the registry under REG_KEY. On close the order is fixed: confirm discarding edits, save bounds
' and checkboxes, write the three spreadsheets to ss9Dir, then start the background share upload.
' Every step swallows its own exceptions, so a failed save never blocks closing.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services
Imports System.IO
Imports System.Threading

Namespace Forms
Partial Public Class RelatedAreaMapperForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Shows or hides each data row from row 1 down; row 0 is never touched. A row must pass
    ''' RelatedAreaService.SearchRowMatches on columns 16, 5, 7, 10, 11 and 12 with the two checkbox
    ''' flags, and when a subject is chosen its column 3 Tag must equal that subject's code.
    ''' </summary>
    Private Sub ApplySearchFilter()
        Try
            If fpAdd.Sheets.Count = 0 Then Return
            Dim sv As SheetView = fpAdd.ActiveSheet
            ' A sheet with zero or one row has no data rows to filter.
            If sv.RowCount <= 1 Then Return

            Dim search As String = txtSearch.Text.Trim()
            Dim searchRel As Boolean = chkSearchRel.Checked
            Dim searchSubj As Boolean = chkSearchSubj.Checked
            Dim subjectName As String = If(cboAddSubject.SelectedItem Is Nothing, "전과목", cboAddSubject.SelectedItem.ToString())
            ' A subject name missing from _subjectCodeMap gives an empty code, which turns off the
            ' subject condition below.
            Dim subjectCode As String = If(_subjectCodeMap.ContainsKey(subjectName), _subjectCodeMap(subjectName), "")

            fpAdd.SuspendLayout()
            For r As Integer = 1 To sv.RowCount - 1
                Dim curriCode As String = If(sv.Cells(r, 16).Value, "").ToString()
                Dim subjName As String = If(sv.Cells(r, 5).Value, "").ToString()
                Dim relName As String = If(sv.Cells(r, 7).Value, "").ToString()
                Dim achieve As String = If(sv.Cells(r, 10).Value, "").ToString()
                Dim act1 As String = If(sv.Cells(r, 11).Value, "").ToString()
                Dim act2 As String = If(sv.Cells(r, 12).Value, "").ToString()
                Dim matched As Boolean = RelatedAreaService.SearchRowMatches(search, curriCode, subjName, relName, achieve, act1, act2, searchRel, searchSubj)
                If matched AndAlso subjectCode <> "" Then
                    ' A missing or non-string Tag becomes empty, so with subject code "X" selected
                    ' such a row is hidden even when its text matches.
                    Dim rSubjCode As String = If(TryCast(sv.Cells(r, 3).Tag, String), "")
                    matched = (rSubjCode = subjectCode)
                End If
                sv.Rows(r).Visible = matched
            Next
            fpAdd.ResumeLayout()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Saving below runs only when _dirtyCurri is false or the user answers Yes; any other answer
    ''' sets e.Cancel, keeping the form open and skipping all saves and the upload.
    ''' </summary>
    Private Sub Form_Closing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If _dirtyCurri Then
            Dim ans = DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(
                "저장하지 않은 교과 관련영역 편집이 있습니다." & Environment.NewLine &
                "저장하지 않고 닫으면 편집한 내용이 사라집니다. 그래도 닫을까요?",
                "미저장 편집",
                MessageBoxButtons.YesNo,
                MessageBoxIcon.Warning)
            If ans <> DialogResult.Yes Then
                e.Cancel = True
                Return
            End If
        End If

        SaveFormBounds()
        SaveChecks()
        Try
            ' Each file save has its own Try, so one failing spreadsheet does not stop the others
            ' from being written.
            If Not Directory.Exists(ss9Dir) Then Directory.CreateDirectory(ss9Dir)
            Try : fpF1.Save(Path.Combine(ss9Dir, "관련영역매핑F1.ss9"), False) : Catch : End Try
            Try : SubjectSpread.Save(Path.Combine(ss9Dir, "관련영역매핑Chu.ss9"), False) : Catch : End Try
            Try : fpAdd.Save(Path.Combine(ss9Dir, "관련영역매핑Add.ss9"), False) : Catch : End Try
        Catch
        End Try
        ' Runs after the local saves, so the form finishes closing without waiting for the upload.
        ShareToNationIfChanged()
    End Sub

    Private Sub ShareToNationIfChanged()
        ' When VerifySilent is set no upload thread is started.
        If VerifySilent Then Return
        Try
            ' The upload runs on its own STA thread marked as background, so it does not keep the
            ' process alive, and its exceptions are caught inside the thread.
            Dim t As New Thread(Sub()
                                    Try
                                        KanShareUploader.Share(thak, AppSettings.gBan, tyear, False, Nothing)
                                    Catch
                                    End Try
                                End Sub)
            t.SetApartmentState(ApartmentState.STA)
            t.IsBackground = True
            t.Start()
        Catch
        End Try
    End Sub

    Private Sub OnBtnHwpClick(sender As Object, e As EventArgs) Handles btnHwp.Click
        OutputHubForm.문서로열기(Me, "kandoc", "", thak, 0, "", "")
    End Sub

#Region " 레지스트리 체크 상태 저장/복원 "

    ''' <summary>
    ''' Each checkbox is stored as 1 or 0 under names that RestoreChecks reads back.
    ''' </summary>
    Private Sub SaveChecks()
        Try
            My.Computer.Registry.SetValue(REG_KEY, "055ChkAch", If(chkAchievement.Checked, 1, 0))
            My.Computer.Registry.SetValue(REG_KEY, "055ChkAct", If(chkActivity.Checked, 1, 0))
            My.Computer.Registry.SetValue(REG_KEY, "055ChkCompact", If(chkCompact.Checked, 1, 0))
        Catch
        End Try
    End Sub

    Private Sub RestoreChecks()
        Try
            Dim vAch = My.Computer.Registry.GetValue(REG_KEY, "055ChkAch", Nothing)
            Dim vAct = My.Computer.Registry.GetValue(REG_KEY, "055ChkAct", Nothing)
            Dim vCom = My.Computer.Registry.GetValue(REG_KEY, "055ChkCompact", Nothing)
            ' A missing value leaves the checkbox unchanged, and any nonzero value checks it;
            ' column visibility is then reapplied to match.
            If vAch IsNot Nothing Then chkAchievement.Checked = (CInt(vAch) <> 0)
            If vAct IsNot Nothing Then chkActivity.Checked = (CInt(vAct) <> 0)
            If vCom IsNot Nothing Then chkCompact.Checked = (CInt(vCom) <> 0)
            ApplyColumnVisibility()
        Catch
        End Try
    End Sub
#End Region

#Region " 폼 창 크기/위치 저장·복원 "
    Private Sub SaveFormBounds()
        Try
            ' RestoreBounds is used when the form is maximized or minimized, so the saved
            ' rectangle is the normal-size window rather than the screen.
            Dim r = If(Me.WindowState = FormWindowState.Normal, Me.Bounds, Me.RestoreBounds)
            My.Computer.Registry.SetValue(REG_KEY, "055Left", r.Left)
            My.Computer.Registry.SetValue(REG_KEY, "055Top", r.Top)
            My.Computer.Registry.SetValue(REG_KEY, "055Width", r.Width)
            My.Computer.Registry.SetValue(REG_KEY, "055Height", r.Height)
            My.Computer.Registry.SetValue(REG_KEY, "055State", CInt(Me.WindowState))
        Catch
        End Try
    End Sub

    Private Sub RestoreFormBounds()
        Try
            Dim savedLeft = CInt(My.Computer.Registry.GetValue(REG_KEY, "055Left", -1))
            Dim savedTop = CInt(My.Computer.Registry.GetValue(REG_KEY, "055Top", -1))
            Dim w = CInt(My.Computer.Registry.GetValue(REG_KEY, "055Width", -1))
            Dim h = CInt(My.Computer.Registry.GetValue(REG_KEY, "055Height", -1))
            Dim st = CInt(My.Computer.Registry.GetValue(REG_KEY, "055State", 0))
            ' The -1 defaults mean nothing was saved yet. Negative coordinates and sizes of 100 or
            ' less are rejected, so a window saved at Left -1200 is not restored.
            If savedLeft >= 0 AndAlso savedTop >= 0 AndAlso w > 100 AndAlso h > 100 Then
                Dim r = New Rectangle(savedLeft, savedTop, w, h)
                Dim onScreen = False
                ' Bounds are applied only when they overlap some screen's working area, so a
                ' window saved on a monitor that is no longer attached is not placed off-screen.
                For Each scr As Screen In Screen.AllScreens
                    If scr.WorkingArea.IntersectsWith(r) Then onScreen = True : Exit For
                Next
                If onScreen Then
                    Me.StartPosition = FormStartPosition.Manual
                    Me.Bounds = r
                End If
            End If
            ' The form is maximized whenever no exception occurs. The bounds set above become the
            ' size it returns to when the user restores it.
            Me.WindowState = FormWindowState.Maximized
        Catch
        End Try
    End Sub
#End Region

End Class
End Namespace
