' Holds the state and start-up of the teacher-hours allocation form, plus the year selector placed
' beside the title. The constructor reads the semester and year, then builds the grid and its
' bars, loads teachers and adds the year combo box, in that order. On closing, unsaved
' non-curricular edits are checked first, then a fingerprint of the current snapshot is compared
' with the saved one. Unless the form is view-only, the grid is then saved into the selected plan
' slot in the store. Switching the year saves the current plan under the old year before
' reloading.
Namespace Forms
Partial Public Class JeondamTeacherPoolForm
    Inherits EduXtraForm

    Private ReadOnly clr구분선 As Color = DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamGridStyle.구분선색
    Private ReadOnly clr연구분선 As Color = Color.FromArgb(163, 188, 222)
    ''' <summary>
    ''' Four-level lookup: two string keys, then two integer keys, ending in an integer count.
    ''' </summary>
    Private ReadOnly _banHours As Dictionary(Of String, Dictionary(Of String, Dictionary(Of Integer, Dictionary(Of Integer, Integer)))) = New Dictionary(Of String, Dictionary(Of String, Dictionary(Of Integer, Dictionary(Of Integer, Integer))))()
    Private ReadOnly _펼친학년 As HashSet(Of Integer) = New HashSet(Of Integer)()
    Private ReadOnly _방배정 As Dictionary(Of String, String) = New Dictionary(Of String, String)(StringComparer.Ordinal)
    Private _방목록신원 As String = CStr(True)
    Private ReadOnly _방용량 As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)(StringComparer.Ordinal)
    ''' <summary>
    ''' Declaring the upper bound as 20 gives 21 elements (indices 0 to 20), the same as _슬롯줄수.
    ''' </summary>
    Private _슬롯첫행 As Integer() = New Integer(20) {}
    Private _슬롯줄수 As Integer() = New Integer(20) {}
    Private ReadOnly _행슬롯 As Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)()
    Private ReadOnly _걸러진방 As List(Of String) = New List(Of String)()
    Private ReadOnly _비교과sisu As Dictionary(Of Integer, String()) = New Dictionary(Of Integer, String())()
    Private ReadOnly _비교과고침 As HashSet(Of Integer) = New HashSet(Of Integer)()
    ''' <summary>
    ''' BG갈래 and BG번호 are parallel arrays of six entries each, matched by index.
    ''' </summary>
    Private ReadOnly BG갈래() As String = {"사서", "보건", "영양", "상담", "기타", "외부강사"}
    Private ReadOnly BG번호() As Integer = {55, 56, 57, 58, 59, 70}
    Private ReadOnly clrHeaderBg As Color = Color.FromArgb(47, 111, 180)
    Private ReadOnly clrAltRow As Color = Color.FromArgb(245, 250, 255)
    Private ReadOnly clrSeqBg As Color = Color.FromArgb(230, 238, 248)
    Private ReadOnly clrGridLine As Color = Color.FromArgb(190, 205, 220)
    Private sido As String = "", schoolFull As String = "", tyear As String = AppSettings.gYear
    Private _suppressGrid As Boolean = False
    Private _합줄자리 As Integer = -1
    Private _끌기시작행 As Integer = -1
    Private _끌기시작열 As Integer = -1
    Private _끌던중 As Boolean = False
    Private _subjHours As Dictionary(Of String, Dictionary(Of String, Dictionary(Of Integer, Integer))) = New Dictionary(Of String, Dictionary(Of String, Dictionary(Of Integer, Integer)))()
    Private matrixRow As Integer = -1, matrixTarget As Integer = 20, matrixSlot As String = ""
    Private _mtxLoading As Boolean = False
    ''' <summary>
    ''' Holds six buttons (indices 0 to 5); btn학기 below holds three.
    ''' </summary>
    Private btn안() As System.Windows.Forms.Button = New System.Windows.Forms.Button(5) {}
    Private _sel안 As Integer = 1
    Private _보는것 As String = "서버"
    Private btn학기() As System.Windows.Forms.Button = New System.Windows.Forms.Button(2) {}
    ''' <summary>
    ''' While this is empty, the server-save check in the closing handler is skipped.
    ''' </summary>
    Private _저장본지문 As String = ""
    Private _aiCounter As Integer = 0
    Private _aiRunning As Boolean = False
    Private _baseStatus As String = ""
    Private _보기만 As Boolean = False
    Private _noteBase As String = ""
    Private ReadOnly _열때학년 As Dictionary(Of String, HashSet(Of Integer)) = New Dictionary(Of String, HashSet(Of Integer))(StringComparer.Ordinal)

    Public Sub New()
        InitializeComponent()
        Me.WindowState = FormWindowState.Maximized
        Try
            ' Only the exact values "1학기" and "2학기" are applied; any other value, or a missing
            ' variable, leaves the store's semester unchanged.
            Dim sem As String = Environment.GetEnvironmentVariable("LANLENIX_207SEM")
            If sem = "1학기" OrElse sem = "2학기" Then DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamPlanStore.학기 = sem
        Catch ex As Exception
        End Try
        Try
            Me.Icon = EduAppIcon.앱아이콘(32)
        Catch ex As Exception
        End Try
        ' A Nothing setting becomes an empty string, so the EndsWith check below is safe to call.
        sido = If(AppSettings.gCity, "")
        schoolFull = If(AppSettings.gSchool, "")
        ' The suffix is added once; an empty name or one that already ends in 초등학교 is left as it
        ' is.
        If schoolFull <> "" AndAlso Not schoolFull.EndsWith("초등학교") Then
            schoolFull &= "초등학교"
        End If
        tyear = AppSettings.gYear
        ' The store's year is set before SetupSpread and LoadTeachers, so those loads read the
        ' right year.
        DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamPlanStore.연도 = tyear
        SetupSpread()
        ' The button colours are captured after SetupSpread so they can be restored later.
        _btnLoadOrigColor = btnLoad.BackColor
        _btnSaveOrigColor = btnSave.BackColor
        Try
            Text = "전담/비교과 시간배당"
        Catch ex As Exception
        End Try
        Build결과패널()
        Build배정안Bar()
        BuildAI배정Bar()
        MoveButtonsToMidBar()
        LoadTeachers()
        Try
            ShowSaveAudit()
        Catch ex As Exception
        End Try
        Try
            연도칸만들기207()
        Catch ex As Exception
        End Try
        ' The automatic fit runs at start-up only when this variable is exactly "1", and any error
        ' it raises is ignored.
        If Environment.GetEnvironmentVariable("LANLENIX_AIFIT") = "1" Then
            Try
                DoAIFit(True, Nothing)
            Catch ex As Exception
            End Try
        End If
        AddHandler Me.FormClosing,
            Sub(sc As Object, ce As FormClosingEventArgs)
                If _비교과고침.Count > 0 Then
                    Dim answer As DialogResult = DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("고친 비교과 시수를 아직 저장하지 않았습니다. 저장하고 닫을까요?", "전담/비교과 시간배당", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                    If answer = DialogResult.Cancel Then
                        ce.Cancel = True
                        Return
                    End If
                    If answer = DialogResult.Yes Then
                        btnSave_Click(btnSave, EventArgs.Empty)
                        ' If saving did not clear the edit set, closing is cancelled so the edits
                        ' are not lost.
                        If _비교과고침.Count > 0 Then
                            ce.Cancel = True
                            Return
                        End If
                    End If
                End If
                ' The server check runs only for an editable form viewing the server copy that has
                ' a stored fingerprint differing from the current snapshot.
                If Not _보기만 AndAlso _보는것 = "서버" AndAlso _저장본지문 <> "" AndAlso 스냅지문() <> _저장본지문 Then
                    ' Answering No falls through to the store save below, so the edits are kept
                    ' only in the selected plan slot.
                    Dim answer As DialogResult = DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("고친 배당을 서버에 저장하지 않았습니다. 저장하고 닫을까요?" & vbCrLf & "[아니요]면 안" & CStr(Sel안()) & "에만 담아 둡니다.", "전담/비교과 시간배당", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                    If answer = DialogResult.Cancel Then
                        ce.Cancel = True
                        Return
                    End If
                    If answer = DialogResult.Yes Then
                        btnSave_Click(btnSave, EventArgs.Empty)
                        ' A failed save leaves the fingerprints different, which cancels the
                        ' close.
                        If 스냅지문() <> _저장본지문 Then
                            ce.Cancel = True
                            Return
                        End If
                    End If
                End If
                If _보기만 Then Return
                Try
                    ' The snapshot is saved before its slot is marked as the main plan. Errors are
                    ' swallowed so the form still closes.
                    DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamPlanStore.Save안(_sel안, SnapshotFromGrid())
                    DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamPlanStore.Set정본안(_sel안)
                Catch ex As Exception
                End Try
            End Sub
    End Sub

    Private Sub 연도칸만들기207()
        ' Guards against building the combo box a second time.
        If cboYear207 IsNot Nothing Then Return
        Dim yr As Integer = 2026
        ' tyear is parsed, with gYear used only if tyear is Nothing, and 2026 as the fallback. For
        ' example, "2025" fills the items 2024학년도, 2025학년도 and 2026학년도 and selects the middle one.
        If Not Integer.TryParse(If(tyear, AppSettings.gYear), yr) Then yr = 2026
        cboYear207 = New System.Windows.Forms.ComboBox() With {
            .DropDownStyle = ComboBoxStyle.DropDownList,
            .Font = New Font("맑은 고딕", 12.0F, FontStyle.Bold),
            .Width = 130,
            .Cursor = Cursors.Hand}
        Dim host As Control
        For y As Integer = yr - 1 To yr + 1
            cboYear207.Items.Add(CStr(y) & "학년도")
        Next
        cboYear207.SelectedItem = CStr(yr) & "학년도"
        AddHandler cboYear207.SelectedIndexChanged, AddressOf 연도바뀜207
        ' The combo box is placed in the title label's container, or on the form itself if the
        ' label has no parent.
        host = If(lblTitle.Parent, Me)
        host.Controls.Add(cboYear207)
        cboYear207.BringToFront()
        연도칸자리207()
        ' Resizing the host or the title re-runs the layout handlers so the combo box stays next
        ' to the title.
        AddHandler host.Resize, AddressOf ResetYearColumn
        AddHandler lblTitle.SizeChanged, AddressOf ReapplyYearColumn
    End Sub

    Private Sub 연도칸자리207()
        Try
            If cboYear207 Is Nothing OrElse lblTitle Is Nothing Then Return
            cboYear207.Left = lblTitle.Left + lblTitle.Width + 16
            ' Centres the combo box vertically on the title. For example, a label of height 40 and
            ' a combo of height 29 give an offset of 11\2 = 5. Math.Max stops a taller combo from
            ' moving above the label.
            cboYear207.Top = lblTitle.Top + Math.Max(0, (lblTitle.Height - cboYear207.Height) \ 2)
            PositionRightControls()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub 연도바뀜207(sender As Object, e As EventArgs)
        Try
            ' Strips the suffix, so "2025학년도" becomes "2025". Picking the year already shown
            ' returns without doing anything.
            Dim picked As String = If(cboYear207.SelectedItem, "").ToString().Replace("학년도", "").Trim()
            If picked = "" OrElse picked = tyear Then Return
            Try
                ' The save happens before tyear and the store's year change, so the snapshot is
                ' filed under the year being left.
                If Not _보기만 Then DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamPlanStore.Save안(_sel안, SnapshotFromGrid())
            Catch ex As Exception
            End Try
            tyear = picked
            ' The store's year must be updated before LoadTeachers so the reload reads the new
            ' year.
            DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamPlanStore.연도 = tyear
            LoadTeachers()
            Try
                ShowSaveAudit()
            Catch ex As Exception
            End Try
            lblStatus.Text = tyear & "학년도 자료를 불러왔습니다"
        Catch ex As Exception
            ' Any failure while switching is reported in a message box instead of being thrown.
            DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(Me, "그 해 자료를 읽지 못했습니다: " & ex.Message, "전담/비교과 시간배당")
        End Try
    End Sub

End Class
End Namespace
