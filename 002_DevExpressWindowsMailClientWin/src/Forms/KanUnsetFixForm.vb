Imports DevExpress.WindowsMailClient.Win.Data

Namespace Forms
''' <summary>
''' 관련영역 이름 정리 — 계획(마스터)에 없는 이름으로 들어간 배정을 고른다.
''' 줄마다 계획의 영역으로 바꾸거나(ReplaceMap), 계획에 새 영역으로 올리거나(NewAreaTags), 그대로 둔다.
''' </summary>
Public Class KanUnsetFixForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Sentinel entry shown last in the combo list. Picking it sends a row to NewAreaTags instead
    ''' of ReplaceMap, so it must never be equal to a master area name.
    ''' </summary>
    Private Const 새영역 As String = "★ 계획에 새 영역으로 등록"
    ''' <summary>
    ''' Row i of the grid always belongs to _tags(i), because rows are added in this order and users
    ''' cannot add or delete rows.
    ''' </summary>
    Private ReadOnly _tags As List(Of RelatedAreaService.UnsetTagInfo)
    Private ReadOnly grid As New DataGridView() With {
        .Dock = DockStyle.Fill, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .RowHeadersVisible = False,
        .SelectionMode = DataGridViewSelectionMode.CellSelect, .BackgroundColor = Color.White, .EditMode = DataGridViewEditMode.EditOnEnter}

    ''' <summary>계획에 없는 이름의 수</summary>
    Public ReadOnly Property TagCount As Integer
        Get
            Return _tags.Count
        End Get
    End Property

    ''' <summary>옛 이름 → 계획의 영역</summary>
    Public ReadOnly Property ReplaceMap As Dictionary(Of String, String)
        Get
            Dim map As New Dictionary(Of String, String)(StringComparer.Ordinal)
            ' Commits a combo edit still in progress, so a choice the user has not yet left is
            ' still read.
            grid.EndEdit()
            For i As Integer = 0 To _tags.Count - 1
                Dim v As String = Convert.ToString(grid.Rows(i).Cells(3).Value)
                ' An empty cell means leave the name as it is. For example, a row for tag "A" set
                ' to master "B" gives map("A") = "B".
                If v <> "" AndAlso v <> 새영역 Then map(_tags(i).Tag) = v
            Next
            Return map
        End Get
    End Property

    ''' <summary>계획에 새 영역으로 올릴 이름</summary>
    Public ReadOnly Property NewAreaTags As List(Of String)
        Get
            Dim list As New List(Of String)
            grid.EndEdit()
            For i As Integer = 0 To _tags.Count - 1
                ' Only rows set to the sentinel are listed, in _tags order.
                If Convert.ToString(grid.Rows(i).Cells(3).Value) = 새영역 Then list.Add(_tags(i).Tag)
            Next
            Return list
        End Get
    End Property

    Public Sub New(thak As Integer, tyear As String)
        _tags = RelatedAreaService.CollectUnsetTags(thak, tyear)
        Text = "관련영역 이름 정리 — " & thak & "학년 " & tyear
        ClientSize = New Size(900, 560)
        StartPosition = FormStartPosition.CenterParent
        Font = New Font("맑은 고딕", 9.5F)

        Dim masters As New List(Of String)
        For Each r As DataRow In RelatedAreaService.GetMasterList(thak).Rows
            ' Master names are compared after StripBuho and Trim. Blank and duplicate results are
            ' dropped, so each choice appears once.
            Dim n As String = RelatedAreaService.StripBuho(Convert.ToString(r("영역명"))).Trim()
            If n <> "" AndAlso Not masters.Contains(n) Then masters.Add(n)
        Next
        ' The leading empty choice is the "leave as is" value that both result properties skip.
        Dim choices As New List(Of String) From {""}
        choices.AddRange(masters)
        choices.Add(새영역)

        grid.Columns.Add("이름", "계획에 없는 이름")
        grid.Columns.Add("건수", "배정 수")
        grid.Columns.Add("표기", "적힌 모양")
        Dim col As New DataGridViewComboBoxColumn() With {.HeaderText = "바꿀 영역 (빈칸 = 그대로)", .Width = 260}
        col.Items.AddRange(choices.ToArray())
        grid.Columns.Add(col)
        grid.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        For c As Integer = 0 To 2
            grid.Columns(c).ReadOnly = True
        Next
        For Each t In _tags
            ' The fourth value is the combo's starting choice, taken from SuggestMasterFor over
            ' the same masters list.
            grid.Rows.Add(t.Tag, t.Count, String.Join(" / ", t.OrigVariants), RelatedAreaService.SuggestMasterFor(t.Tag, masters))
        Next

        Dim hint As New Label() With {.Dock = DockStyle.Top, .Height = 40, .Padding = New Padding(12, 0, 0, 0), .TextAlign = ContentAlignment.MiddleLeft,
            .Text = "이름마다 계획의 영역을 고르면 그 이름으로 바꿉니다. 새 영역으로 등록하거나 빈칸(그대로)으로 둘 수 있습니다."}
        Dim bottom As New FlowLayoutPanel() With {.Dock = DockStyle.Bottom, .Height = 50, .FlowDirection = FlowDirection.RightToLeft, .Padding = New Padding(8)}
        Dim btnCancel As New Button() With {.Text = "취소", .Size = New Size(96, 34), .DialogResult = DialogResult.Cancel}
        Dim btnOk As New Button() With {.Text = "정리", .Size = New Size(110, 34), .DialogResult = DialogResult.OK}
        bottom.Controls.AddRange(New Control() {btnCancel, btnOk})
        ' The Fill grid is added before the Top and Bottom panels, so it takes whatever space they
        ' leave.
        Controls.Add(grid)
        Controls.Add(hint)
        Controls.Add(bottom)
        ' Both buttons set DialogResult, so the caller reads ReplaceMap and NewAreaTags only after
        ' an OK result.
        AcceptButton = btnOk
        CancelButton = btnCancel
    End Sub
End Class
End Namespace
