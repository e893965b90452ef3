Imports DevExpress.WindowsMailClient.Win.Modules.Weekly

Namespace Forms

    ''' <summary>
    ''' 시수누계 수정 — 과목별 이번 주 시수와 누계를 보여 주고, 고친 누계를 과목별 보정값
    ''' (고친 누계 − 계산 누계)으로 저장한다. 보정값은 WeeklyMode.FixedAccumUpTo 가 누계에 더한다.
    ''' </summary>
    Public Class SisuNugeEditForm
        Inherits EduXtraForm

        ''' <summary>저장 단추로 닫혔으면 True — 부른 창이 시수표를 다시 채운다.</summary>
        Public Property Saved As Boolean = False

        ''' <summary>
        ''' A dialog that lists one row per subject code, showing this week's count, the current
        ''' cumulative and an editable cumulative. On save, it loads the stored corrections, adds
        ''' the gap between each edited value and the shown value, and writes them back. Rows are
        ''' added in subjCodes order, so row i in OnSaveClick is read as subjCodes(i). A null code
        ''' list or dictionary becomes empty.
        ''' </summary>
        Private ReadOnly thak As Integer
        Private ReadOnly hakki As String
        Private ReadOnly tyear As String
        Private ReadOnly subjCodes As String()
        Private ReadOnly 누계 As Dictionary(Of String, Integer)
        Private ReadOnly grid As New DataGridView()

        Public Sub New(thak As Integer, hakki As String, tyear As String, subjCodes As String(),
                       thisWeek As Dictionary(Of String, Integer), 누계 As Dictionary(Of String, Integer))
            Me.thak = thak : Me.hakki = hakki : Me.tyear = tyear
            Me.subjCodes = If(subjCodes, New String() {})
            Me.누계 = If(누계, New Dictionary(Of String, Integer))
            Me.Text = "시수 누계 수정  (" & thak & "학년 " & hakki & ")"
            Me.Font = New Font("맑은 고딕", 9)
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.StartPosition = FormStartPosition.CenterParent
            Me.ClientSize = New Size(360, 420)
            Me.BackColor = Color.White

            grid.SetBounds(12, 12, 336, 350)
            grid.AllowUserToAddRows = False
            grid.AllowUserToDeleteRows = False
            grid.RowHeadersVisible = False
            grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            grid.Columns.Add("과목", "과목")
            grid.Columns.Add("이번주", "이번 주")
            grid.Columns.Add("누계", "누계")
            grid.Columns.Add("고친누계", "고친 누계")
            ' Only column 3 can be edited, so the first three columns always keep the values
            ' passed in.
            For c As Integer = 0 To 2 : grid.Columns(c).ReadOnly = True : Next
            For Each code In Me.subjCodes
                ' A null thisWeek, or a code missing from it, shows 0.
                Dim w = If(thisWeek IsNot Nothing AndAlso thisWeek.ContainsKey(code), thisWeek(code), 0)
                Dim n = If(Me.누계.ContainsKey(code), Me.누계(code), 0)
                ' The edited column starts equal to the shown cumulative, so a row left untouched
                ' adds no correction.
                grid.Rows.Add(WeeklyPlanService.ToSubjectName(code), w, n, n)
            Next
            Controls.Add(grid)

            Dim btnSave As New Button() With {.Text = "저장", .Location = New Point(176, 376), .Size = New Size(80, 30)}
            Dim btnCancel As New Button() With {.Text = "취소", .DialogResult = DialogResult.Cancel, .Location = New Point(268, 376), .Size = New Size(80, 30)}
            AddHandler btnSave.Click, AddressOf OnSaveClick
            Controls.Add(btnSave)
            Controls.Add(btnCancel)
            Me.CancelButton = btnCancel
        End Sub

        Private Sub OnSaveClick(sender As Object, e As EventArgs)
            ' Commits any cell still in edit mode, so its typed value is read below.
            grid.EndEdit()
            ' 지금 보정값에 (고친 누계 − 보이는 누계)를 더한다. 숫자가 아닌 칸은 그대로 둔다.
            Dim 보정 = WeeklyMode.Load누계보정(thak, hakki, tyear)
            For i As Integer = 0 To subjCodes.Length - 1
                Dim code = subjCodes(i)
                Dim v As Integer
                ' A blank or non-numeric cell is skipped, which leaves that subject's stored
                ' correction unchanged.
                If Not Integer.TryParse(Convert.ToString(grid.Rows(i).Cells(3).Value), v) Then Continue For
                ' Example: shown 30, typed 34 and stored correction -2 give a new correction of -2
                ' + (34 - 30) = 2.
                Dim shown = If(누계.ContainsKey(code), 누계(code), 0)
                If v = shown Then Continue For
                보정(code) = If(보정.ContainsKey(code), 보정(code), 0) + (v - shown)
            Next
            ' Writes even when no row changed, which stores the loaded values back as they were.
            WeeklyMode.Save누계보정(thak, hakki, tyear, 보정)
            Saved = True
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End Sub

    End Class

End Namespace
