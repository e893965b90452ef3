Imports DevExpress.WindowsMailClient.Win.Data

Namespace Forms
''' <summary>
''' 관련영역 자동 조정 미리보기 — 추가(부족분)·제거(초과분) 후보를 한 줄씩 보이고, 체크한 것만 돌려준다.
''' </summary>
Public Class KanAutoPreviewForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Pending (additions) come first and Removed after, matching the order of grid rows, so row i
    ''' always maps to _items(i).
    ''' </summary>
    Private ReadOnly _items As New List(Of RelatedAreaService.PendingItem)
    Private ReadOnly grid As New DataGridView() With {
        .Dock = DockStyle.Fill, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .RowHeadersVisible = False,
        .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .BackgroundColor = Color.White,
        .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells}
    Private ReadOnly lblSummary As New Label() With {.Dock = DockStyle.Top, .Height = 44, .Padding = New Padding(12, 0, 0, 0),
        .TextAlign = ContentAlignment.MiddleLeft, .Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold), .ForeColor = Color.FromArgb(19, 100, 160)}

    ''' <summary>체크된 항목 (원래 순서)</summary>
    Public ReadOnly Property CheckedItems As List(Of RelatedAreaService.PendingItem)
        Get
            Dim list As New List(Of RelatedAreaService.PendingItem)
            ' Commits a checkbox edit still in progress, so the box the user just clicked is
            ' counted.
            grid.EndEdit()
            For i As Integer = 0 To grid.Rows.Count - 1
                ' A null cell value counts as unchecked.
                If CBool(If(grid.Rows(i).Cells(0).Value, False)) Then list.Add(_items(i))
            Next
            Return list
        End Get
    End Property

    ''' <param name="topic">한 영역만 조정할 때 그 영역 이름, 여럿이면 ""</param>
    ''' <param name="curAdd">그 영역의 목표 시수 (0 = 여러 영역이거나 목표 없음)</param>
    Public Sub New(topic As String, preview As RelatedAreaService.AutoAddResult, thak As Integer, tyear As String, curAdd As Integer)
        Text = "관련영역 자동 조정 미리보기 — " & thak & "학년 " & tyear & If(topic <> "", " · " & topic, "")
        ClientSize = New Size(1100, 640)
        StartPosition = FormStartPosition.CenterParent
        Font = New Font("맑은 고딕", 9.5F)
        ' With no preview the grid stays empty and the summary reads zero additions and zero
        ' removals.
        If preview IsNot Nothing Then
            _items.AddRange(preview.Pending)
            _items.AddRange(preview.Removed)
        End If
        grid.Columns.Add(New DataGridViewCheckBoxColumn() With {.HeaderText = "적용", .Width = 50})
        For Each h In {"할 일", "영역", "출처", "학기", "날짜", "교과", "단원", "차시", "학습주제", "근거"}
            grid.Columns.Add(h, h)
        Next
        For Each it In _items
            ' Every row starts checked; the action column shows 제거 only for that action and 추가 for
            ' any other value, with (완화) appended when relaxed.
            grid.Rows.Add(True, If(it.동작 = "제거", "제거", "추가") & If(it.완화, "(완화)", ""), it.영역, it.출처, it.학기, it.날짜,
                          it.교과명, it.단원, it.차시, it.주제, it.근거)
        Next
        ' Only column 0, the checkbox, stays editable.
        For c As Integer = 1 To grid.Columns.Count - 1
            grid.Columns(c).ReadOnly = True
        Next
        ' Anything not marked 제거 counts as an addition and the rest as removals, e.g. 5 items with
        ' 2 removals give "추가 3건 · 제거 2건".
        Dim adds = _items.Where(Function(x) x.동작 <> "제거").Count()
        lblSummary.Text = "  추가 " & adds & "건 · 제거 " & (_items.Count - adds) & "건" &
            If(curAdd > 0, "   (목표 " & curAdd & "시간)", "") & "   — 적용할 줄만 체크해 두고 [적용]을 누르세요."

        ' Right-to-left flow puts the first added control rightmost: 취소, then 적용, 모두 해제, 모두 체크.
        Dim bottom As New FlowLayoutPanel() With {.Dock = DockStyle.Bottom, .Height = 50, .FlowDirection = FlowDirection.RightToLeft, .Padding = New Padding(8)}
        Dim btnCancel As New Button() With {.Text = "취소", .Size = New Size(96, 34), .DialogResult = DialogResult.Cancel}
        Dim btnOk As New Button() With {.Text = "적용", .Size = New Size(110, 34), .DialogResult = DialogResult.OK}
        Dim btnNone As New Button() With {.Text = "모두 해제", .Size = New Size(96, 34)}
        Dim btnAll As New Button() With {.Text = "모두 체크", .Size = New Size(96, 34)}
        AddHandler btnAll.Click, Sub() SetAll(True)
        AddHandler btnNone.Click, Sub() SetAll(False)
        bottom.Controls.AddRange(New Control() {btnCancel, btnOk, btnNone, btnAll})
        ' The Fill grid is added first so the Top label and Bottom panel dock before it.
        Controls.Add(grid)
        Controls.Add(lblSummary)
        Controls.Add(bottom)
        ' Enter and Esc map to the buttons, whose DialogResult closes the form.
        AcceptButton = btnOk
        CancelButton = btnCancel
    End Sub

    Private Sub SetAll(v As Boolean)
        ' Ends any pending edit first so the edited cell does not keep its old value over the one
        ' set here.
        grid.EndEdit()
        For Each r As DataGridViewRow In grid.Rows
            r.Cells(0).Value = v
        Next
    End Sub
End Class
End Namespace
