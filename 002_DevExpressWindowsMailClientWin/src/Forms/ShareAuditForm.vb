Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
''' <summary>
''' 공유 이력 — 우리 학교의 최근 실시간 적용(공유) 기록(시각·자료·적용자·학반·IP). 실시간 적용 허브의 [이력]에서 연다.
''' </summary>
Public Class ShareAuditForm
    Inherits EduXtraForm

    ''' <summary>
    ''' The grid's columns are added in the constructor, and their order must match the first five
    ''' fields of each fetched row.
    ''' </summary>
    Private ReadOnly grid As New DataGridView() With {
        .Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
        .RowHeadersVisible = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect,
        .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill, .BackgroundColor = Color.White}
    Private ReadOnly lblInfo As New Label() With {.Dock = DockStyle.Bottom, .Height = 28, .TextAlign = ContentAlignment.MiddleLeft}

    Public Sub New()
        Text = "공유 이력"
        Size = New Size(760, 520)
        StartPosition = FormStartPosition.CenterParent
        For Each h In {"시각", "자료", "적용자", "학반", "IP"}
            grid.Columns.Add(h, h)
        Next
        Controls.Add(grid)
        Controls.Add(lblInfo)
    End Sub

    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        Dim rows As List(Of String()) = Nothing
        Cursor = Cursors.WaitCursor
        Try
            ' Any exception is swallowed here and leaves rows as Nothing, which the check below
            ' reports as a connection failure; the cursor is restored either way.
            rows = EasyEduWebApi.GetShareAuditRecent(300)
        Catch
        Finally
            Cursor = Cursors.Default
        End Try
        ' An empty list is not treated as failure; it shows no rows and "최근 0건".
        If rows Is Nothing Then lblInfo.Text = "  공유 이력을 불러오지 못했습니다 — 인터넷 연결을 확인하세요." : Return
        ' 최신이 위로 (시각은 yyyy-MM-dd HH:mm:ss 글자)
        For Each r In rows.OrderByDescending(Function(x) If(x.Length > 0, x(0), ""))
            ' Only the first five fields fill cells; extra fields are dropped, and a shorter array
            ' fills fewer cells.
            grid.Rows.Add(r.Cast(Of Object)().Take(5).ToArray())
        Next
        lblInfo.Text = "  최근 " & rows.Count & "건"
    End Sub

End Class
End Namespace
