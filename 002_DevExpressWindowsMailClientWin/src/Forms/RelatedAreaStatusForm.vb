' Shows a per-grade summary of related-area hours in a grid, either as a floating, draggable
' window or docked into the right-hand panel of a SplitContainer placed beside an existing
' control. The constructor makes sure the grade's master list exists and styles the grid. Load
' wires the drag and hover handlers, restores the saved window geometry when the form is floating,
' and starts LoadStatusData. LoadStatusData fetches the summary on a background task and marshals
' back through BeginInvoke to bind it, then runs FormatColumns and AutoFitHeight; CellFormatting
' colours cells row by row. The window geometry and the embedded panel width are kept as values
' under one FormSettings registry key.
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Forms

Public Class RelatedAreaStatusForm
    Inherits EduStdForm

    ' 현재 학년 / 상태
    Private _thak As Integer
    Private _expanded As Boolean = True
    ''' <summary>
    ''' The height to return to when expanding. It is updated by AutoFitHeight and again just before
    ''' collapsing.
    ''' </summary>
    Private _expandedHeight As Integer = 500
    ''' <summary>
    ''' The mouse position inside the pressed header control when the left button went down;
    ''' OnHeaderMouseMove subtracts it so the grab point stays under the cursor.
    ''' </summary>
    Private _dragOffset As Point

    ' 임베드 모드 (SplitContainer Panel2 안에 들어갈 때 — 폼 독립성은 유지,
    ' 단 Panel1(DevAV 메인) 크기는 줄이지 않음)
    Private _embedded As Boolean = False
    ''' <summary>
    ''' Set only by EmbedInSplit; while it is Nothing the form is floating, and IsEmbedded,
    ''' EmbeddedVisible, HideEmbedded and ShowEmbedded all treat it that way.
    ''' </summary>
    Private _split As SplitContainer = Nothing

    ' 버튼 hover 색
    Private ReadOnly _btnNormalBg As Color = Color.FromArgb(55, 60, 67)
    ''' <summary>
    ''' The two toggle-button colours swapped by the MouseEnter and MouseLeave lambdas wired in
    ''' Load.
    ''' </summary>
    Private ReadOnly _btnHoverBg As Color = Color.FromArgb(75, 82, 92)

    Public ReadOnly Property IsExpanded As Boolean
        Get
            Return _expanded
        End Get
    End Property

    ''' <summary>
    ''' Any failure while checking or fetching the master list is swallowed, so the form still opens
    ''' and just shows whatever the summary query returns.
    ''' </summary>
    Public Sub New(thak As Integer)
        InitializeComponent()
        _thak = thak
        lblTitle.Text = "  " & thak & "학년 관련영역 시수 현황"

        ' master 테이블 비었으면 웹앱에서 자동 가져오기
        Try
            ' The master rows are fetched from the web only when the local list for this grade has
            ' no rows.
            If DevExpress.WindowsMailClient.Win.Data.RelatedAreaService.GetMasterList(thak).Rows.Count = 0 Then
                DevExpress.WindowsMailClient.Win.Data.RelatedAreaService.EnsureMasterFromWeb(thak)
            End If
        Catch
        End Try

        SetupGridStyle()
    End Sub

    Private Sub RelatedAreaStatusForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Both the header panel and its title label get the drag handlers, so a press on either
        ' one moves the form.
        AddHandler pnlHeader.MouseDown, AddressOf OnHeaderMouseDown
        AddHandler pnlHeader.MouseMove, AddressOf OnHeaderMouseMove
        AddHandler lblTitle.MouseDown, AddressOf OnHeaderMouseDown
        AddHandler lblTitle.MouseMove, AddressOf OnHeaderMouseMove
        AddHandler btnToggle.MouseEnter, Sub() btnToggle.BackColor = _btnHoverBg
        AddHandler btnToggle.MouseLeave, Sub() btnToggle.BackColor = _btnNormalBg
        AddHandler Me.Paint, AddressOf OnFormPaint
        ' An embedded form is positioned by its split panel, so the saved floating geometry is
        ' skipped. EmbedInSplit sets _embedded before it calls Show, which is what raises Load.
        If Not _embedded Then RestorePosition()
        LoadStatusData()
    End Sub

    ''' <summary>
    ''' 임베드 — fillControl(보통 DevAV 메인 컨트롤) 을 SplitContainer 의 Panel1 로 옮기고
    ''' 이 폼을 Panel2 에 폼독립(TopLevel=False + Dock=Fill) 상태로 끼운다.
    ''' 사용자가 SplitContainer SplitterDistance 를 마우스로 드래그해 분할선을 움직일 수 있다.
    ''' </summary>
    Public Sub EmbedInSplit(fillControl As Control, Optional panelWidth As Integer = 400)
        ' Without a control that has a parent there is nothing to swap out, so the method returns
        ' and the form stays unembedded.
        If fillControl Is Nothing Then Exit Sub
        Dim parentCtl = fillControl.Parent : If parentCtl Is Nothing Then Exit Sub

        _embedded = True
        ' The collapse button changes Height, which has no effect under Dock Fill; while embedded,
        ' visibility goes through HideEmbedded and ShowEmbedded instead.
        Try : btnToggle.Visible = False : Catch : End Try

        _split = New SplitContainer() With {
            .Orientation = Orientation.Vertical,
            .Dock = DockStyle.Fill,
            .FixedPanel = FixedPanel.Panel2,  ' 우측(관련영역) 패널은 고정 폭, 좌측(메인)이 splitter 움직임 흡수
            .SplitterWidth = 6
        }

        ' The original child index is kept so that the SplitContainer can take fillControl's place
        ' in the parent's docking order.
        Dim idx = parentCtl.Controls.GetChildIndex(fillControl)
        parentCtl.Controls.Remove(fillControl)
        fillControl.Dock = DockStyle.Fill
        _split.Panel1.Controls.Add(fillControl)

        ' EduStdForm → 폼 독립 컨트롤화
        Me.TopLevel = False
        ' WinForms refuses to add a top-level Form to another control's Controls collection, so
        ' TopLevel must be False before the Add below.
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Dock = DockStyle.Fill
        _split.Panel2.Controls.Add(Me)
        ' Show makes the child form visible and raises Load, which starts the first data load.
        MyBase.Show()

        parentCtl.Controls.Add(_split)
        Try : parentCtl.Controls.SetChildIndex(_split, idx) : Catch : End Try

        ' 저장된 패널 폭 복원
        Try
            ' A missing value falls back to panelWidth, and a stored width outside 200–900 is
            ' replaced by it.
            Dim saved = CInt(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & AppSettings.RegRoot & "\FormSettings",
                                                           "RelAreaPanelW", panelWidth))
            If saved < 200 OrElse saved > 900 Then saved = panelWidth
            ' The splitter distance is the width of Panel1. For example, a 1400-px container with
            ' a saved width of 400 and a 6-px splitter gives 1400 - 400 - 6 = 994, so Panel2 ends
            ' up 400 px wide.
            Dim target = _split.Width - saved - _split.SplitterWidth
            If target > 100 AndAlso target < _split.Width Then _split.SplitterDistance = target
        Catch
        End Try

        ' Each user move of the splitter stores Panel2's width, which is the value the restore
        ' above reads. The handler is attached after the restore, so setting SplitterDistance
        ' there does not write the value back.
        AddHandler _split.SplitterMoved, Sub()
                                             Try
                                                 My.Computer.Registry.SetValue("HKEY_CURRENT_USER\" & AppSettings.RegRoot & "\FormSettings",
                                                                               "RelAreaPanelW", _split.Panel2.Width)
                                             Catch
                                             End Try
                                         End Sub
    End Sub

    ''' <summary>관련영역 패널이 현재 보이는 상태인지.</summary>
    Public ReadOnly Property EmbeddedVisible As Boolean
        Get
            ' False while floating; true only when embedded and Panel2 is not collapsed.
            Return _split IsNot Nothing AndAlso Not _split.IsDisposed AndAlso Not _split.Panel2Collapsed
        End Get
    End Property

    ''' <summary>관련영역 패널을 숨김 (토글로 호출)</summary>
    Public Sub HideEmbedded()
        If _split IsNot Nothing AndAlso Not _split.IsDisposed Then
            _split.Panel2Collapsed = True
        End If
    End Sub

    ''' <summary>관련영역 패널을 다시 표시 (토글로 호출 — 최신 데이터 갱신)</summary>
    Public Sub ShowEmbedded()
        If _split IsNot Nothing AndAlso Not _split.IsDisposed Then
            _split.Panel2Collapsed = False
            ' The grid is reloaded on every reshow, so hours changed while the panel was hidden
            ' appear on it.
            RefreshData(_thak)
        End If
    End Sub

    ''' <summary>임베드 상태 여부 (외부에서 토글 결정용)</summary>
    Public ReadOnly Property IsEmbedded As Boolean
        Get
            Return _split IsNot Nothing AndAlso Not _split.IsDisposed
        End Get
    End Property

    ' 폼 외곽선
    Private Sub OnFormPaint(sender As Object, e As PaintEventArgs)
        ' Draws a one-pixel solid border in the same grey on all four sides of the client area.
        ControlPaint.DrawBorder(e.Graphics, Me.ClientRectangle,
                                Color.FromArgb(120, 130, 145), 1, ButtonBorderStyle.Solid,
                                Color.FromArgb(120, 130, 145), 1, ButtonBorderStyle.Solid,
                                Color.FromArgb(120, 130, 145), 1, ButtonBorderStyle.Solid,
                                Color.FromArgb(120, 130, 145), 1, ButtonBorderStyle.Solid)
    End Sub

    Private Sub SetupGridStyle()
        Dim headerStyle As New DataGridViewCellStyle()
        headerStyle.BackColor = Color.FromArgb(47, 111, 180)
        headerStyle.ForeColor = Color.White
        headerStyle.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
        headerStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        headerStyle.SelectionBackColor = Color.FromArgb(47, 111, 180)
        headerStyle.SelectionForeColor = Color.White
        dgv.ColumnHeadersDefaultCellStyle = headerStyle
        ' Header visual styles are turned off; otherwise the system theme would paint over the
        ' blue header style.
        dgv.EnableHeadersVisualStyles = False

        Dim cellStyle As New DataGridViewCellStyle()
        cellStyle.Font = New Font("맑은 고딕", 9.5F)
        cellStyle.ForeColor = dgv.ForeColor   ' an unset colour draws no text under Mono
        cellStyle.SelectionBackColor = Color.FromArgb(180, 210, 240)
        cellStyle.SelectionForeColor = Color.FromArgb(20, 20, 20)
        dgv.DefaultCellStyle = cellStyle

        Dim altStyle As New DataGridViewCellStyle()
        altStyle.BackColor = Color.White
        dgv.AlternatingRowsDefaultCellStyle = altStyle
        dgv.GridColor = Color.FromArgb(226, 232, 240)
    End Sub

    ''' <summary>
    ''' The title shows a counting marker until the background query returns. If GetStatusSummary
    ''' throws, dt stays Nothing, the grid keeps its previous rows, and the title is still reset.
    ''' </summary>
    Private Sub LoadStatusData()
        Try
            ' The form and the grade are copied into locals, so the task works with the grade
            ' current at call time even if RefreshData changes _thak meanwhile.
            Dim selfForm = Me
            Dim thak As Integer = _thak

            ' 비동기 — 다른 탭 로드 중에도 응답성 보장.
            Try
                Me.lblTitle.Text = "  " & thak & "학년 관련영역 시수 현황   (세는 중…)"
            Catch
            End Try
            Threading.Tasks.Task.Run(Sub()
                                         Dim dt As DataTable = Nothing
                                         Try
                                             dt = DevExpress.WindowsMailClient.Win.Data.RelatedAreaService.GetStatusSummary(thak)
                                         Catch
                                         End Try
                                         Try
                                             ' BeginInvoke needs a live window handle, so a form
                                             ' closed or not yet shown while the query ran gets no
                                             ' callback.
                                             If selfForm.IsDisposed OrElse Not selfForm.IsHandleCreated Then Exit Sub
                                             selfForm.BeginInvoke(New Action(Sub()
                                                                                 Try
                                                                                     If dt IsNot Nothing Then
                                                                                         selfForm.dgv.DataSource = Nothing
                                                                                         selfForm.dgv.DataSource = dt
                                                                                         selfForm.FormatColumns()
                                                                                         ' This runs after binding because the height depends
                                                                                         ' on the number of bound rows.
                                                                                         selfForm.AutoFitHeight()
                                                                                         selfForm.dgv.Refresh()
                                                                                     End If
                                                                                     selfForm.lblTitle.Text = "  " & thak & "학년 관련영역 시수 현황"
                                                                                 Catch
                                                                                 End Try
                                                                             End Sub))
                                         Catch
                                         End Try
                                     End Sub)
        Catch
        End Try
    End Sub

    Private Sub AutoFitHeight()
        Try
            Dim rowCount = dgv.Rows.Count
            ' Allows 64 px for the header and column headers, 32 per row and 22 spare. For
            ' example, 10 rows give 64 + 320 + 22 = 406, capped at the primary screen's working
            ' height minus 100.
            Dim totalH = 64 + rowCount * 32 + 22
            Dim maxH = Screen.PrimaryScreen.WorkingArea.Height - 100
            Me.Height = Math.Min(totalH, maxH)
            _expandedHeight = Me.Height
        Catch
        End Try
    End Sub

    Private Sub FormatColumns()
        ' With no columns bound yet there is nothing to style.
        If dgv.Columns.Count = 0 Then Exit Sub
        Try
            ' 부호 stays in the table but is hidden, 영역명 fills the leftover width, and 계획 and 합계 are
            ' shown as 기준 and 편성.
            If dgv.Columns.Contains("부호") Then dgv.Columns("부호").Visible = False
            dgv.ScrollBars = ScrollBars.Vertical

            If dgv.Columns.Contains("영역명") Then
                dgv.Columns("영역명").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                dgv.Columns("영역명").MinimumWidth = 130
            End If

            ' One bold font object is shared by the 계획, 합계 and 비고 column styles.
            Dim numFont = New Font("맑은 고딕", 10.5F, FontStyle.Bold)

            If dgv.Columns.Contains("계획") Then
                dgv.Columns("계획").HeaderText = "기준"
                dgv.Columns("계획").Width = 42
                dgv.Columns("계획").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                dgv.Columns("계획").DefaultCellStyle.Font = numFont
            End If
            If dgv.Columns.Contains("1학기") Then
                dgv.Columns("1학기").HeaderText = "1학기"
                dgv.Columns("1학기").Width = 44
                dgv.Columns("1학기").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            End If
            If dgv.Columns.Contains("2학기") Then
                dgv.Columns("2학기").HeaderText = "2학기"
                dgv.Columns("2학기").Width = 44
                dgv.Columns("2학기").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            End If
            If dgv.Columns.Contains("합계") Then
                dgv.Columns("합계").HeaderText = "편성"
                dgv.Columns("합계").Width = 46
                dgv.Columns("합계").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                dgv.Columns("합계").DefaultCellStyle.Font = numFont
            End If
            If dgv.Columns.Contains("비고") Then
                dgv.Columns("비고").HeaderText = "비고"
                dgv.Columns("비고").Width = 50
                dgv.Columns("비고").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                dgv.Columns("비고").DefaultCellStyle.Font = numFont
                ' 우측 패딩 — 그리드 우측 여백 균형
                dgv.Columns("비고").DefaultCellStyle.Padding = New Padding(0, 0, 6, 0)
            End If

            ' 컬럼 순서: 영역명, 계획, 1학기, 2학기, 편성, 비고
            Try
                ' DisplayIndex is set in list order, so the visible order does not depend on the
                ' column order of the returned table; the hidden 부호 is left out of the list.
                Dim orderedNames = New String() {"영역명", "계획", "1학기", "2학기", "합계", "비고"}
                For i = 0 To orderedNames.Length - 1
                    If dgv.Columns.Contains(orderedNames(i)) Then
                        dgv.Columns(orderedNames(i)).DisplayIndex = i
                    End If
                Next
            Catch
            End Try
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Header cells (RowIndex -1) are skipped. Cell styles are set on every paint, so each rule
    ''' below only changes the cell being drawn.
    ''' </summary>
    Private Sub dgv_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgv.CellFormatting
        If e.RowIndex < 0 Then Exit Sub
        Try
            Dim colName = dgv.Columns(e.ColumnIndex).Name

            Try
                ' If the table has no 비고 column, this lookup throws; the error is swallowed and
                ' formatting goes on with the per-column rules.
                Dim buho = dgv.Rows(e.RowIndex).Cells("비고").Value
                ' Every cell of a row whose note is 목록밖 turns orange, and its note cell is bold 9
                ' pt. The early exit stops the column colours below from overriding this.
                If buho IsNot Nothing AndAlso buho.ToString() = "목록밖" Then
                    e.CellStyle.BackColor = Color.FromArgb(255, 244, 224)
                    e.CellStyle.ForeColor = Color.FromArgb(190, 100, 0)
                    If colName = "비고" Then
                        e.CellStyle.Font = New Font("맑은 고딕", 9, FontStyle.Bold)
                    End If
                    Exit Sub
                End If
            Catch
            End Try

            Dim numFont = New Font("맑은 고딕", 10.5F, FontStyle.Bold)

            If colName = "비고" Then
                ' The note's sign picks the colour: "+3" shows red, "-2" blue, "0" black, and any
                ' other text keeps the default colour.
                Dim v = If(e.Value Is Nothing, "", e.Value.ToString())
                e.CellStyle.Font = numFont
                If v.StartsWith("+") Then
                    e.CellStyle.ForeColor = Color.FromArgb(192, 0, 0)
                ElseIf v.StartsWith("-") Then
                    e.CellStyle.ForeColor = Color.FromArgb(33, 100, 180)
                ElseIf v = "0" Then
                    e.CellStyle.ForeColor = Color.Black
                End If
            ElseIf colName = "합계" Then
                Dim n As Integer = 0
                ' A value that fails to parse leaves n at 0, so only a positive whole number turns
                ' blue.
                If e.Value IsNot Nothing Then Integer.TryParse(e.Value.ToString(), n)
                e.CellStyle.Font = numFont
                If n > 0 Then e.CellStyle.ForeColor = Color.FromArgb(33, 100, 180)
            ElseIf colName = "계획" Then
                e.CellStyle.Font = numFont
                e.CellStyle.ForeColor = Color.Black
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Returns "" when there is no current row, no 영역명 column, a null cell, or any exception.
    ''' Otherwise it removes the ⚠ mark, trims, then passes the text through StripBuho.
    ''' </summary>
    Public ReadOnly Property SelectedAreaName() As String
        Get
            Try
                If dgv Is Nothing OrElse dgv.CurrentRow Is Nothing Then Return ""
                If Not dgv.Columns.Contains("영역명") Then Return ""
                Dim v = dgv.CurrentRow.Cells("영역명").Value
                If v Is Nothing Then Return ""
                Dim raw As String = v.ToString().Replace("⚠", "").Trim
                Return DevExpress.WindowsMailClient.Win.Data.RelatedAreaService.StripBuho(raw).Trim
            Catch
                Return ""
            End Try
        End Get
    End Property

    Public Sub RefreshData(thak As Integer)
        Try
            If Me.IsDisposed OrElse Me.Disposing Then Exit Sub
            ' A call from another thread re-queues itself on the UI thread and returns at once, so
            ' the grade update and the load always happen on the UI thread.
            If Me.InvokeRequired Then
                Me.BeginInvoke(New Action(Sub() RefreshData(thak)))
                Exit Sub
            End If
            _thak = thak
            Me.lblTitle.Text = "  " & thak & "학년 관련영역 시수 현황"
            LoadStatusData()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Collapsing leaves only the 30-px header. The current height is saved first, so a size
    ''' changed by hand comes back on expand.
    ''' </summary>
    Private Sub btnToggle_Click(sender As Object, e As EventArgs) Handles btnToggle.Click
        If _expanded Then
            _expandedHeight = Me.Height
            _expanded = False
            dgv.Visible = False
            Me.Height = 30
            btnToggle.Text = "▼ 펼치기"
        Else
            _expanded = True
            dgv.Visible = True
            Me.Height = _expandedHeight
            btnToggle.Text = "▲ 접기"
        End If
    End Sub

    Private Sub OnHeaderMouseDown(sender As Object, e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            _dragOffset = e.Location
        End If
    End Sub

    Private Sub OnHeaderMouseMove(sender As Object, e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            ' The form moves by the cursor's distance from the press point. For example, a press
            ' at (50,10) and a move to (60,15) shift it 10 px right and 5 px down.
            Me.Location = New Point(Me.Left + e.X - _dragOffset.X,
                                    Me.Top + e.Y - _dragOffset.Y)
        End If
    End Sub

    Public Sub SavePosition()
        Try
            Dim keyPath As String = "HKEY_CURRENT_USER\" & AppSettings.RegRoot & "\FormSettings"
            ' These four values sit under the same key as the panel width and are read back by
            ' RestorePosition.
            My.Computer.Registry.SetValue(keyPath, "RelAreaLeft", Me.Left)
            My.Computer.Registry.SetValue(keyPath, "RelAreaTop", Me.Top)
            My.Computer.Registry.SetValue(keyPath, "RelAreaWidth", Me.Width)
            My.Computer.Registry.SetValue(keyPath, "RelAreaHeight", Me.Height)
        Catch
        End Try
    End Sub

    Public Sub SetInitialPosition(parentForm As Form)
        If parentForm Is Nothing Then Exit Sub
        ' Puts the form 20 px inside the parent's right edge and 80 px below its top; a parent
        ' with Right 1200 and a 400-px-wide form gives Left 780.
        Me.Location = New Point(parentForm.Right - Me.Width - 20, parentForm.Top + 80)
    End Sub

    Public Sub RestorePosition()
        Try
            Dim keyPath As String = "HKEY_CURRENT_USER\" & AppSettings.RegRoot & "\FormSettings"
            ' A missing value reads as -1, so with no saved position the form keeps its current
            ' geometry.
            Dim savedLeft As Integer = CInt(My.Computer.Registry.GetValue(keyPath, "RelAreaLeft", -1))
            Dim savedTop As Integer = CInt(My.Computer.Registry.GetValue(keyPath, "RelAreaTop", -1))
            Dim savedWidth As Integer = CInt(My.Computer.Registry.GetValue(keyPath, "RelAreaWidth", -1))
            Dim savedHeight As Integer = CInt(My.Computer.Registry.GetValue(keyPath, "RelAreaHeight", -1))

            ' All four values must pass the check: a left or top below zero, a width of 100 or
            ' less, or a height of 50 or less cancels the restore. A restored height is replaced
            ' by AutoFitHeight once a summary binds.
            If savedLeft >= 0 AndAlso savedTop >= 0 AndAlso savedWidth > 100 AndAlso savedHeight > 50 Then
                Me.Location = New Point(savedLeft, savedTop)
                Me.Size = New Size(savedWidth, savedHeight)
            End If
        Catch
        End Try
    End Sub
End Class

End Namespace
