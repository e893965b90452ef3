' A picker dialog lists shared samples from other schools, filtered by the hak passed in and an
' optional region, so the user can multi-select some to open. After the form is shown, LoadList
' fetches the full pool through KanSampleService under EduBusy, filters it, and fills lstSchools.
' _entries is rebuilt on every load and stays index-aligned with the list rows. SelectedEntries
' maps the selected rows back through that alignment, but only after the dialog closes with OK.
Imports System.Drawing.Drawing2D
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
''' <summary>다른 학교 관련영역 샘플 선택 창.
''' 파란 헤더 / 우상단 "학년 · 연도 · 전국 공유" 태그 / 파란 필터 줄
''' (시도 · 조회 · 주황 "무작위 5개") / 학교 목록은 번호 + 학교 명칭(마스킹) + 크기
''' (다중선택, Ctrl 로 여러 줄 선택) /
''' 푸터(읽기전용 안내 · 선택한 학교 열기 · 닫기).</summary>
Public Class KanSamplePickerForm
    ''' <summary>사용자가 "선택한 학교 열기"로 고른 건들(순서대로). 전국 풀을 무작위 추천해 다중 선택.</summary>
    Public ReadOnly Property SelectedEntries As List(Of KanSampleService.SampleEntry)
        Get
            Dim result As New List(Of KanSampleService.SampleEntry)
            ' Cancel, the close button and any non-OK close all yield an empty list, not Nothing.
            If DialogResult <> DialogResult.OK Then Return result
            For Each idx As Integer In lstSchools.SelectedIndices
                ' The bounds check guards against rows and _entries falling out of step.
                If idx >= 0 AndAlso idx < _entries.Count Then result.Add(_entries(idx))
            Next
            Return result
        End Get
    End Property

    Private ReadOnly hak As Integer
    Private ReadOnly tyear As String
    Private _entries As New List(Of KanSampleService.SampleEntry)
    ''' <summary>
    ''' One shared Random instance is reused, so repeated "random 5" clicks draw from a single
    ''' sequence.
    ''' </summary>
    Private ReadOnly _rnd As New Random()

    Public Sub New(학년 As Integer, 연도 As String)
        InitializeComponent()
        hak = 학년
        tyear = If(연도, "")
        lblScope.Text = hak & "학년 · " & tyear & " · 전국 공유"
        cboSido.Items.AddRange({"전체", "서울", "부산", "대구", "인천", "광주", "대전", "울산",
                                "세종", "경기", "강원", "충북", "충남", "전북", "전남", "경북",
                                "경남", "제주"})
        ' This raises SelectedIndexChanged, but OnSearch ignores it because the form is not yet
        ' visible. The first load happens in OnFormShown.
        cboSido.SelectedIndex = 0
    End Sub

    Private Sub OnFormShown(sender As Object, e As EventArgs) Handles MyBase.Shown
        For Each b As Button In {btnSearch, btnRandom5, btnOpenSel, btnCloseX}
            ' Regions are applied only after Shown, when the button sizes are final.
            ApplyRoundRegion(b, 8)
        Next
        LoadList()
    End Sub

    Private Sub OnHeaderPaint(sender As Object, e As PaintEventArgs) Handles headerPanel.Paint
        Using br As New LinearGradientBrush(headerPanel.ClientRectangle,
                Color.FromArgb(54, 142, 206), Color.FromArgb(28, 104, 170), LinearGradientMode.Vertical)
            e.Graphics.FillRectangle(br, headerPanel.ClientRectangle)
        End Using
        Using p As New Pen(Color.FromArgb(96, 176, 230))
            e.Graphics.DrawLine(p, 0, 0, headerPanel.Width, 0)
        End Using
    End Sub

    Private Sub ApplyRoundRegion(c As Control, radius As Integer)
        ' For radius 8 on a 30-pixel-high button, d = min(16, 29) = 16. On a tiny control, d is
        ' clamped to at least 2.
        Dim d As Integer = Math.Max(2, Math.Min(radius * 2, Math.Min(c.Width, c.Height) - 1))
        Dim gp As New GraphicsPath()
        gp.AddArc(0, 0, d, d, 180, 90)
        ' The -1 offsets keep the right and bottom arcs inside the client area.
        gp.AddArc(c.Width - d - 1, 0, d, d, 270, 90)
        gp.AddArc(c.Width - d - 1, c.Height - d - 1, d, d, 0, 90)
        gp.AddArc(0, c.Height - d - 1, d, d, 90, 90)
        gp.CloseFigure()
        c.Region = New Region(gp)
    End Sub

    Private Sub LoadList()
        ' Index 0 ("전체") becomes an empty string, which Filter receives as "no region".
        Dim sido As String = If(cboSido.SelectedIndex <= 0, "", CStr(cboSido.SelectedItem))

        Dim picked As List(Of KanSampleService.SampleEntry) = Nothing
        Dim fetchErr As String = ""
        Dim okJob As Boolean = True
        Try
            ' Run returning False is treated as a user cancel. In that case the current list is
            ' left untouched, and only the status text changes.
            okJob = EduBusy.Run(Me, "다른학교 샘플", Sub(cx)
                                     cx.Step("전국 목록을 받는 중…")
                                     picked = KanSampleService.ListAll(fetchErr)
                                 End Sub, True)
        Catch ex As Exception
            ' A thrown fetch error falls into the same offline path as ListAll returning Nothing.
            fetchErr = ex.Message
            picked = Nothing
        End Try
        If Not okJob Then
            lblCount.Text = "조회를 취소했습니다 — [조회]를 누르면 다시 시도합니다"
            Return
        End If

        Cursor = Cursors.WaitCursor
        Try
            If picked Is Nothing Then
                _entries.Clear()
                lstSchools.Items.Clear()
                lblCount.Text = "인터넷에 연결되지 않았습니다"
                EduMsg.Show(Me, "인터넷이 연결되지 않았습니다 — 잠시 뒤 [조회]를 다시 눌러 주세요.", "다른학교 샘플")
                Return
            End If
            _entries = KanSampleService.Filter(picked, hak, sido)

            lstSchools.BeginUpdate()
            lstSchools.Items.Clear()
            For i = 0 To _entries.Count - 1
                Dim it = _entries(i)
                ' Bytes are rounded up to whole KB. For example, 1500 bytes becomes 2KB, and 0
                ' bytes stays 0KB.
                Dim kb As Long = CLng(Math.Ceiling(it.Size / 1024.0))
                ' The number is right-aligned in four columns, e.g. "   3.  name   (2KB)". Only
                ' MaskedName is shown.
                lstSchools.Items.Add(String.Format("{0,4}.  {1}   ({2:N0}KB)", i + 1, it.MaskedName, kb))
            Next
            lstSchools.EndUpdate()
            lblCount.Text = hak & "학년 다른 학교 자료 — 학교를 골라 [선택한 학교 열기]"
            ' An empty result replaces the hint text with a "no shared data" message naming the
            ' region, or 전국 when no region is set.
            If _entries.Count = 0 Then _
                lblCount.Text = hak & "학년 " & If(sido = "", "전국", sido) & " 공유 자료가 없습니다"
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub OnSearch(sender As Object, e As EventArgs) Handles btnSearch.Click, cboSido.SelectedIndexChanged
        ' This guard skips the load triggered while the constructor sets the initial region.
        If Not Visible Then Return
        LoadList()
    End Sub

    Private Sub OnRandom5(sender As Object, e As EventArgs) Handles btnRandom5.Click
        SelectRandom(5)
    End Sub

    Friend Sub SelectRandom(n As Integer)
        lstSchools.ClearSelected()
        If _entries.Count = 0 Then Return
        Dim picks As New HashSet(Of Integer)
        ' Duplicate draws do not grow the set, so the loop ends at min(n, count) distinct rows.
        ' With 3 entries and n = 5, all 3 are selected.
        Do While picks.Count < Math.Min(n, _entries.Count)
            picks.Add(_rnd.Next(_entries.Count))
        Loop
        For Each i In picks
            lstSchools.SetSelected(i, True)
        Next
        ' SelectedIndices is in ascending order, so this scrolls to two rows above the first
        ' selected row.
        If picks.Count > 0 Then lstSchools.TopIndex = Math.Max(0, lstSchools.SelectedIndices(0) - 2)
    End Sub

    ''' <summary>안전 검증(시험용): 목록에 학교(명) 텍스트가 새어 나오면 그 줄을 돌려준다.</summary>
    Friend Function FindNameLeak() As String
        For i = 0 To lstSchools.Items.Count - 1
            Dim line As String = lstSchools.Items(i).ToString()
            Dim ent = If(i < _entries.Count, _entries(i), Nothing)
            ' A row is reported if it contains the entry's unmasked School text of two or more
            ' characters. The first such row is returned, or "" when none match.
            If ent IsNot Nothing AndAlso ent.School.Length >= 2 AndAlso line.Contains(ent.School) Then
                Return line
            End If
        Next
        Return ""
    End Function

    Friend ReadOnly Property EntryCount As Integer
        Get
            Return _entries.Count
        End Get
    End Property

    Private Sub OnOpenSel(sender As Object, e As EventArgs) Handles btnOpenSel.Click
        If lstSchools.SelectedIndices.Count = 0 Then
            EduMsg.Show(Me, "열어 볼 학교를 목록에서 골라 주세요." & vbCrLf &
                           "여러 학교를 한 번에 보려면 Ctrl 키로 여러 줄을 고르거나 [무작위 5개]를 누르세요.",
                        "다른학교 샘플")
            Return
        End If
        ' Setting DialogResult to OK is what makes SelectedEntries return the selection.
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub OnListDoubleClick(sender As Object, e As EventArgs) Handles lstSchools.DoubleClick
        ' A double-click with no row selected is ignored rather than closing with an empty OK.
        If lstSchools.SelectedIndices.Count = 0 Then Return
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub OnCloseClick(sender As Object, e As EventArgs) Handles btnCloseX.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub
End Class
End Namespace
