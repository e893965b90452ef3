Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
''' <summary>
''' 원본 저장 이력 — 웹서버 표준 교육과정(원본)에 누가 언제 무엇을 저장했는지(curri/log/list). 원본관리의 [저장 이력]에서 연다.
''' </summary>
Public Class CurriSaveLogForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Year given to the constructor. It appears in the title and is sent with the log request.
    ''' </summary>
    Private ReadOnly tyear As String
    Private ReadOnly grid As New DataGridView() With {
        .Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
        .RowHeadersVisible = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect,
        .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells, .BackgroundColor = Color.White}
    Private ReadOnly lblInfo As New Label() With {.Dock = DockStyle.Bottom, .Height = 28, .TextAlign = ContentAlignment.MiddleLeft}

    Public Sub New(year As String)
        tyear = year
        Text = "원본 저장 이력 (" & year & ")"
        Size = New Size(980, 560)
        StartPosition = FormStartPosition.CenterParent
        ' The grid is added before the label so that the bottom-docked label is laid out first and
        ' the Fill grid takes the remaining space.
        Controls.Add(grid)
        Controls.Add(lblInfo)
    End Sub

    ''' <summary>
    ''' The log is fetched only after the window is visible, so the wait cursor shows during the
    ''' request.
    ''' </summary>
    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        Dim dt As DataTable = Nothing
        Cursor = Cursors.WaitCursor
        Try
            ' Any exception is swallowed and leaves dt as Nothing, which the next check reports as
            ' a failed load.
            dt = EduApiClient.CurriLogList(tyear, 300)
        Catch
        Finally
            Cursor = Cursors.Default
        End Try
        ' Only a failed fetch ends here. An empty table still binds and shows "0건".
        If dt Is Nothing Then lblInfo.Text = "  저장 이력을 불러오지 못했습니다 — 관리자 인증이나 인터넷 연결을 확인하세요." : Return
        ' Columns whose names are not in this map keep their original headers.
        Dim heads As New Dictionary(Of String, String) From {
            {"time", "저장시각"}, {"user", "저장자"}, {"school", "학교"}, {"pc", "PC"}, {"ip", "IP"}, {"grade", "학년"},
            {"hakki", "학기"}, {"code", "교과코드"}, {"name", "교과명"}, {"pub", "출판사"}, {"rows", "행수"}}
        grid.DataSource = dt
        For Each c As DataGridViewColumn In grid.Columns
            If heads.ContainsKey(c.DataPropertyName) Then c.HeaderText = heads(c.DataPropertyName)
        Next
        ' Example: a table with 12 rows shows "  12건".
        lblInfo.Text = "  " & dt.Rows.Count & "건"
    End Sub

End Class
End Namespace
