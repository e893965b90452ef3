' Shows upload or download progress to a caller that repeatedly calls 보고 with the current file
' name, its position in the batch and byte counts. Redraws are throttled, and each one paints a
' size/percent status line and a rounded fill bar, re-centring the window whenever the owner has
' moved. Explicit Refresh calls repaint the labels and bar at once instead of waiting for the next
' paint message. Cancel only sets 취소됨, which the caller must poll to stop the transfer; after
' that, every later report is ignored.
Namespace Forms
Partial Public Class EduTransferProgressForm
    Inherits EduXtraForm

    Private _취소됨 As Boolean = False
    Private ReadOnly _동사 As String
    ''' <summary>
    ''' Environment.TickCount, in milliseconds, of the last painted update.
    ''' </summary>
    Private _마지막갱신 As Integer = 0
    ''' <summary>
    ''' Owner's last known top-left corner; Point.Empty means nothing has been recorded yet.
    ''' </summary>
    Private _부모자리 As Point = Point.Empty

    Public ReadOnly Property 취소됨 As Boolean
        Get
            Return _취소됨
        End Get
    End Property

    '' 올리기면 True, 내려받기면 False
    Public Sub New(ByVal 올리기 As Boolean)
        InitializeComponent()
        _동사 = If(올리기, "올리는 중", "내려받는 중")
        Me.Text = If(올리기, "올리기", "내려받기")
        lblFile.Text = _동사 & "…"
    End Sub

    Private Sub EduTransferProgressForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        EduMaterialForm.둥글(btnCancel, 9)
        둥글게(panelTrack, 7)
        If Me.Owner IsNot Nothing Then
            ' Centres the window over the owner, using integer division for the offsets.
            Me.Location = New Point(Me.Owner.Left + (Me.Owner.Width - Me.Width) \ 2,
                                    Me.Owner.Top + (Me.Owner.Height - Me.Height) \ 2)
        End If
    End Sub

    '' 한 번에 한 파일(파일명·몇 번째·전체 바이트)씩 받는다
    Public Sub 보고(ByVal 파일명 As String, ByVal 몇번째 As Integer, ByVal 전체개수 As Integer,
                    ByVal 현재 As Long, ByVal 전체 As Long)
        If _취소됨 Then Return
        Dim 지금 As Integer = Environment.TickCount
        ' Updates arriving within 80 ms of the last paint are skipped, but a final report (현재 >=
        ' 전체) always paints, so 100% is never lost to throttling.
        If 현재 < 전체 AndAlso (지금 - _마지막갱신) < 80 Then Return
        _마지막갱신 = 지금

        부모따라가기()

        Dim 이름 As String = If(파일명, "")
        If 전체개수 > 1 Then 이름 &= "  (" & 몇번째 & "/" & 전체개수 & ")"
        lblFile.Text = 이름

        Dim 퍼센트 As Integer = 0
        ' Example: 현재 512, 전체 2048 gives 25. The result is clamped to 100, and 전체 of 0 leaves it
        ' at 0 to avoid dividing by zero.
        If 전체 > 0 Then 퍼센트 = CInt(Math.Min(100L, 현재 * 100L \ 전체))
        lblStat.Text = 크기글(현재) & " / " & 크기글(전체) & "   ·   " & 퍼센트 & "%  " & _동사
        채움(퍼센트)
        lblFile.Refresh()
        lblStat.Refresh()
    End Sub

    Private Sub 채움(ByVal pct As Integer)
        Dim 너비 As Integer = CInt(panelTrack.ClientSize.Width * (pct / 100.0))
        ' A non-zero fill is at least 14 px wide, the diameter of its radius-7 rounded corners, so
        ' the arcs always fit.
        If pct > 0 AndAlso 너비 < 14 Then 너비 = 14
        panelFill.Width = 너비
        ' An empty fill gets no region, since a rounded path cannot be built on zero width.
        If 너비 > 0 Then 둥글게(panelFill, 7) Else panelFill.Region = Nothing
        panelFill.Refresh()
    End Sub

    Private Sub 부모따라가기()
        If Me.Owner Is Nothing Then Return
        Dim 현재자리 As New Point(Me.Owner.Left, Me.Owner.Top)
        ' The first call only records the position, so re-centring happens only after the owner
        ' actually moves.
        If _부모자리 = Point.Empty Then _부모자리 = 현재자리
        If _부모자리 <> 현재자리 Then
            _부모자리 = 현재자리
            Me.Location = New Point(Me.Owner.Left + (Me.Owner.Width - Me.Width) \ 2,
                                    Me.Owner.Top + (Me.Owner.Height - Me.Height) \ 2)
        End If
    End Sub

    Private Shared Sub 둥글게(ByVal c As Control, ByVal r As Integer)
        ' The old region is kept so it can be disposed once the new one replaces it.
        Dim 이전 As System.Drawing.Region = c.Region
        Using gp As New System.Drawing.Drawing2D.GraphicsPath()
        Dim d As Integer = r * 2
        ' Quarter arcs of diameter d, one per corner, run clockwise from the top-left to form a
        ' rounded rectangle.
        gp.AddArc(0, 0, d, d, 180, 90)
        gp.AddArc(c.Width - d, 0, d, d, 270, 90)
        gp.AddArc(c.Width - d, c.Height - d, d, d, 0, 90)
        gp.AddArc(0, c.Height - d, d, d, 90, 90)
        gp.CloseFigure()
        c.Region = New System.Drawing.Region(gp)
        End Using
        If 이전 IsNot Nothing Then 이전.Dispose()
    End Sub

    Private Shared Function 크기글(ByVal b As Long) As String
        ' Example: 1536 gives "1.5 KB" and 1048576 gives "1.0 MB".
        If b < 1024 * 1024 Then
            If b < 1024 Then Return b & " B"
            Return (b / 1024.0).ToString("0.0") & " KB"
        End If
        Return (b / (1024.0 * 1024.0)).ToString("0.0") & " MB"
    End Function

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Only a flag is set here; the transfer continues until the caller checks 취소됨.
        _취소됨 = True
        btnCancel.Enabled = False
        lblStat.Text = "취소하고 있습니다…"
        lblStat.Refresh()
    End Sub

End Class
End Namespace
