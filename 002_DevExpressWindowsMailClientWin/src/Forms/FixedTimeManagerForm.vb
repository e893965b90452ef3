' Shows the fixed lessons of one grade and class for a school year in a spreadsheet, filtered by
' semester and subject, and lets the unit name and topic be edited. Rows loaded from the database
' are held in _all. FillSheet lays a subject-filtered subset onto the sheet and stores each row's
' _all index in the hidden code cell's Tag. WriteBackEdits copies edited cells back through that
' index before any redraw, save or delete. The school calendar (holidays and term boundary dates)
' is loaded before the rows, so each row can be flagged when its date is no longer a teaching day.
' Buttons save all loaded rows, release one row, release every calendar-rejected row, or move
' earlier-year dates onto this year's teaching days of the same semester and weekday.
Imports System.Drawing.Drawing2D
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
''' <summary>
''' 고정시간 전체보기/편집 — 한 학년·한 반의 고정된 수업을 학기·교과로 걸러 본다.
''' 단원명·학습주제는 고칠 수 있고, 저장·고정 해제·어긋난 고정 정리·올해 날짜로 옮기기를 한다.
''' </summary>
Partial Public Class FixedTimeManagerForm
    Inherits EduXtraForm

    ''' <summary>
    ''' The grade, class, semester label and school year the form is bound to. _tyear is kept as
    ''' text and parsed to an integer where year comparisons are needed. Each semester change
    ''' replaces _hakki with the combo's choice, which is "" when all semesters are chosen.
    ''' </summary>
    Private _thak As Integer
    Private _hakki As String
    Private _tyear As String
    Private _tban As Integer

    Private _all As DataTable                                   ' 조회해 온 전체 자료
    ''' <summary>
    ''' Sheet row r (r ≥ 1, since row 0 is the header) shows _all row _view(r - 1). The same index
    ''' is also stored in the hidden code cell's Tag, and that Tag is what edit and delete code
    ''' reads.
    ''' </summary>
    Private ReadOnly _view As New List(Of Integer)              ' 화면에 펼친 _all의 행번호(교과로 거른 것)
    Private ReadOnly _subjKeys As New List(Of String)           ' 교과 콤보 항목별 과목 이름("" = 전체 교과)
    Private _initialSubject As String = ""          ' 들어왔을 때 미리 고를 교과(한 번 쓰고 비운다)
    Private _loading As Boolean = False             ' 불러오는 동안 콤보 이벤트 막기
    ''' <summary>
    ''' Lets a cancelled semester change put the combo back to the index whose data is actually
    ''' loaded.
    ''' </summary>
    Private _hakkiIndex As Integer = 1              ' 지금 조회한 학기 콤보 자리

    ''' <summary>
    ''' Column positions must match the order of the header texts and width arrays in
    ''' SetupSpreadSheet. Every loop that fills or reads cells addresses columns only through these
    ''' constants.
    ''' </summary>
    Private Const C_학년 As Integer = 0
    Private Const C_학기 As Integer = 1
    Private Const C_날짜 As Integer = 2
    Private Const C_요일 As Integer = 3
    Private Const C_교시 As Integer = 4
    Private Const C_교과 As Integer = 5
    Private Const C_단원 As Integer = 6               ' 고칠 수 있음
    Private Const C_주제 As Integer = 7               ' 고칠 수 있음
    Private Const C_순번 As Integer = 8
    Private Const C_코드 As Integer = 9               ' 감춤(Tag에 _all 행번호)
    Private Const COLS As Integer = 10

    ' 휴일 — 학사일정 기준으로 수업이 없는 날.
    Private ReadOnly _holidays As New Dictionary(Of Date, String)
    ' 학기 시작·끝과 방학 경계(학사일정에서 뽑아냄) — 수업일 셈(올해 날짜로 옮기기)의 바탕.
    Private _시업식 As Date
    ''' <summary>
    ''' Each boundary stays Nothing (Date.MinValue) when the calendar lacks that item. Every check
    ''' against these fields first tests for Nothing, so a missing boundary simply turns that rule
    ''' off.
    ''' </summary>
    Private _여름방학식 As Date
    Private _여름개학식 As Date
    Private _겨울방학식 As Date
    Private _겨울개학식 As Date
    Private _종업식 As Date

    ' 지금 학사일정으로는 수업이 없는 날에 묶인 칸 수(조회마다 다시 잰다).
    Private _staleCount As Integer = 0

    Private Shared ReadOnly FIXED_TEXT As Color = Color.FromArgb(48, 0, 88)        ' 먹빛
    Private Shared ReadOnly STALE_TEXT As Color = Color.FromArgb(190, 30, 45)      ' 붉은빛 — 지금 학사일정으로는 셀 수 없는 날
    Private Shared ReadOnly STALE_BG As Color = Color.FromArgb(255, 236, 238)      ' 옅은 분홍 바탕
    ''' <summary>
    ''' One shared bold font is reused for every flagged date cell, so redraws don't create a font
    ''' per row.
    ''' </summary>
    Private Shared ReadOnly STALE_FONT As New Font("맑은 고딕", 9.5, FontStyle.Bold)

    ' 전년도(작년) 날짜로 남은 고정 수.
    Private _oldYearCount As Integer = 0

    ''' <summary>
    ''' subjectName preselects the subject combo on the first load only; Nothing or blank leaves it
    ''' on all subjects.
    ''' </summary>
    Public Sub New(ByVal thak As Integer, ByVal tban As Integer, ByVal hakki As String, ByVal tyear As String, Optional ByVal subjectName As String = "")
        InitializeComponent()
        _thak = thak
        _tban = tban
        _hakki = hakki
        _tyear = tyear
        _initialSubject = If(subjectName, "").Trim()
        lblSub.Text = $"{_thak}학년 {_tban}반 · {_tyear}학년도    (단원명/학습주제 편집 가능)"
    End Sub

    ''' <summary>
    ''' The order matters. The sheet must exist before filters and sizing touch it. Filters are
    ''' filled with events suppressed, so no premature reload happens. The calendar is loaded before
    ''' LoadFromDb because FillSheet flags rows through 배치불가사유.
    ''' </summary>
    Private Sub FixedTimeManagerForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        SetupSpreadSheet()
        SetupFilters()
        LoadSchoolCalendar()
        LoadFromDb()
        SizeColumns()
        ' 단추 둥근 모서리
        RoundControl(btn저장, 8)
        RoundControl(btn선택행삭제, 8)
        RoundControl(btn어긋난고정, 8)
        RoundControl(btn닫기, 8)
    End Sub

    Private Sub pnlHeader_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles pnlHeader.Paint
        ' 설명: 안내판 — 세로 그라디언트와 맨 위 밝은 줄 하나.
        Dim r As Rectangle = pnlHeader.ClientRectangle
        ' LinearGradientBrush rejects an empty rectangle, so painting is skipped while the panel
        ' has no size.
        If r.Width <= 0 OrElse r.Height <= 0 Then Exit Sub
        Using b As New LinearGradientBrush(r, Color.FromArgb(54, 142, 206), Color.FromArgb(28, 104, 170), LinearGradientMode.Vertical)
            e.Graphics.FillRectangle(b, r)
        End Using
        Using p As New Pen(Color.FromArgb(96, 176, 230))
            e.Graphics.DrawLine(p, 0, 0, r.Width, 0)
        End Using
    End Sub

    Private Sub pnlHeader_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles pnlHeader.Resize
        ' The gradient spans the whole client area, so a resize must repaint all of it rather than
        ' only the newly exposed strip.
        pnlHeader.Invalidate()
    End Sub

    Private Sub pnlFilter_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles pnlFilter.Paint
        ' 설명: 거르기 줄 아래 옅은 구분선 한 줄.
        Using p As New Pen(Color.FromArgb(214, 222, 232))
            e.Graphics.DrawLine(p, 0, pnlFilter.Height - 1, pnlFilter.Width, pnlFilter.Height - 1)
        End Using
    End Sub

    Private Sub pnlBottom_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles pnlBottom.Paint
        ' 설명: 단추줄 위 옅은 선 한 줄.
        Using p As New Pen(Color.FromArgb(220, 225, 230))
            e.Graphics.DrawLine(p, 0, 0, pnlBottom.Width, 0)
        End Using
    End Sub

    ''' <summary>
    ''' Each control gets its own lambda capturing its radius, so every later resize rebuilds the
    ''' region at the new size.
    ''' </summary>
    Private Sub RoundControl(ByVal c As Control, ByVal radius As Integer)
        ' 설명: 컨트롤 둥근 모서리 — 크기가 바뀔 때마다 영역을 새로 만든다.
        AddHandler c.Resize, Sub() ApplyRoundRegion(c, radius)
        ApplyRoundRegion(c, radius)
    End Sub

    ''' <summary>
    ''' Builds a rounded-rectangle path from four corner arcs of diameter d and installs it as the
    ''' control's clip region. d is twice the radius, capped at the shorter side. For example,
    ''' radius 8 on a 100×30 button gives d = 16, while on a 100×10 control d = 10 and the ends
    ''' become half circles.
    ''' </summary>
    Private Sub ApplyRoundRegion(ByVal c As Control, ByVal radius As Integer)
        If c.Width <= 2 OrElse c.Height <= 2 Then Exit Sub
        Dim d As Integer = Math.Min(radius * 2, Math.Min(c.Width, c.Height))
        If d < 2 Then Exit Sub
        Using gp As New GraphicsPath()
            gp.AddArc(0, 0, d, d, 180, 90)
            gp.AddArc(c.Width - d, 0, d, d, 270, 90)
            gp.AddArc(c.Width - d, c.Height - d, d, d, 0, 90)
            gp.AddArc(0, c.Height - d, d, d, 90, 90)
            gp.CloseFigure()
            Dim oldRegion As Region = c.Region
            c.Region = New Region(gp)
            ' The old region is disposed only after the new one is assigned, so the control never
            ' holds a disposed region.
            If oldRegion IsNot Nothing Then oldRegion.Dispose()
        End Using
    End Sub

    Private Sub fp1_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles fp1.Resize
        SizeColumns()
    End Sub

    Private Sub SizeColumns()
        ' 설명: 칸 넓이를 화면 폭에 맞춰 다시 잰다 — 남는 폭은 단원명·학습주제가 나눠 가진다.
        Try
            If fp1.Sheets.Count = 0 Then Exit Sub
            Dim sh As FarPoint.Win.Spread.SheetView = fp1.Sheets(0)
            If sh.ColumnCount < COLS Then Exit Sub
            ' Below 700 usable pixels the widths set in SetupSpreadSheet are left as they are.
            Dim avail As Integer = fp1.ClientSize.Width - 28
            If avail < 700 Then Exit Sub
            ' 520 is the sum of the fixed visible widths set below (72 + 170 + 58 + 58 + 96 + 66).
            ' The grade and code columns are hidden and take no width. Whatever remains goes to
            ' the unit name and topic, with at least 200 pixels.
            Dim fixedSum As Integer = 520
            Dim rest As Integer = avail - fixedSum
            If rest < 200 Then rest = 200
            sh.Columns(C_학기).Width = 72
            sh.Columns(C_날짜).Width = 170
            sh.Columns(C_요일).Width = 58
            sh.Columns(C_교시).Width = 58
            sh.Columns(C_교과).Width = 96
            ' The remainder is split 36/64, and the topic takes the rounding leftover, so the two
            ' columns always add up exactly to rest. Example: avail 1028 gives rest 508, unit
            ' CInt(182.88) = 183 and topic 508 − 183 = 325.
            sh.Columns(C_단원).Width = CInt(rest * 0.36)
            sh.Columns(C_주제).Width = rest - CInt(rest * 0.36)
            sh.Columns(C_순번).Width = 66
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Header texts go into frozen row 0 instead of the built-in column header, which is switched
    ''' off. Every data loop therefore starts at row 1, and RowCount = 1 means header only.
    ''' </summary>
    Private Sub SetupSpreadSheet()
        Dim sh As New FarPoint.Win.Spread.SheetView()
        sh.ColumnCount = COLS
        sh.RowCount = 1
        sh.FrozenRowCount = 1
        sh.GrayAreaBackColor = Color.White        ' 자료가 없는 바닥도 하얗게
        sh.OperationMode = FarPoint.Win.Spread.OperationMode.Normal
        sh.ColumnHeaderVisible = False
        sh.RowHeaderVisible = False
        sh.DefaultStyle.Font = New Font("맑은 고딕", 10)

        ' 머리줄 — 맑은 고딕 굵게, 짙은 파랑 바탕에 흰 글씨.
        Dim hdrFont As New Font("맑은 고딕", 10, FontStyle.Bold)
        Dim hdrBack As Color = Color.FromArgb(47, 111, 180)
        Dim hdrFore As Color = Color.White
        Dim hdr() As String = {"학년", "학기", "날짜", "요일", "교시", "교과", "단원명", "학습주제", "순번", "코드"}
        ' The code column has width 0 and is also hidden. It only carries each row's subject code
        ' and, in its Tag, the _all index.
        Dim widths() As Integer = {66, 72, 170, 58, 58, 96, 320, 560, 66, 0}
        Dim gridLine As New FarPoint.Win.LineBorder(Color.FromArgb(190, 205, 220), 1)

        sh.Rows(0).Height = 40
        For i As Integer = 0 To COLS - 1
            sh.Cells(0, i).Value = hdr(i)
            sh.Cells(0, i).BackColor = hdrBack
            sh.Cells(0, i).ForeColor = hdrFore
            sh.Cells(0, i).Font = hdrFont
            sh.Cells(0, i).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            sh.Cells(0, i).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            sh.Cells(0, i).Locked = True
            sh.Cells(0, i).Border = gridLine
            sh.Columns(i).Width = widths(i)
        Next
        For i As Integer = 0 To COLS - 1
            ' Locking is per column, so only unit name and topic cells accept typing. Header cells
            ' are locked individually as well.
            sh.Columns(i).Locked = (i <> C_단원 AndAlso i <> C_주제)   ' 단원명(6)·학습주제(7)만 고칠 수 있다
        Next
        sh.Columns(C_코드).Visible = False
        sh.Columns(C_학년).Visible = False

        ' Clearing before adding replaces any designer sheet, so fp1.Sheets(0) is this sheet for
        ' all other code.
        fp1.Sheets.Clear()
        fp1.Sheets.Add(sh)
    End Sub

    Private Sub SetupFilters()
        ' 설명: 거르기 줄 — 학년은 이 반의 학년에 묶여 감추고, 학기·교과만 고른다.
        _loading = True
        ' _loading is set while the combos are filled, so their SelectedIndexChanged handlers
        ' return at once instead of reloading or redrawing.
        Try
            lbl학년.Visible = False
            cbo학년.Visible = False
            ' 감춘 학년 자리만큼 학기·교과를 왼쪽으로 당긴다
            lbl학기.Left = lbl학년.Left
            cbo학기.Left = cbo학년.Left
            lbl교과.Left = cbo학기.Right + 20
            cbo교과.Left = lbl교과.Right + 4
            cbo학기.Items.Clear()
            cbo학기.Items.Add("전체 학기")
            cbo학기.Items.Add("1학기")
            cbo학기.Items.Add("2학기")
            ' Any semester text other than "2학기", including "", starts on the first semester
            ' rather than on all semesters.
            cbo학기.SelectedIndex = If(_hakki = "2학기", 2, 1)
            _hakkiIndex = cbo학기.SelectedIndex
            cbo교과.Items.Clear()
            cbo교과.Items.Add("전체 교과")
            cbo교과.SelectedIndex = 0
            _subjKeys.Clear()
            ' _subjKeys is kept parallel to the combo items index for index, with "" meaning every
            ' subject.
            _subjKeys.Add("")
        Finally
            _loading = False
        End Try
    End Sub

    Private Sub cbo학기_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbo학기.SelectedIndexChanged
        OnScopeChanged()
    End Sub

    Private Sub OnScopeChanged()
        ' 설명: 학기를 바꾸면 그 학기의 자료를 다시 조회한다 — 저장 안 한 고침이 있으면 먼저 묻는다.
        If _loading Then Exit Sub
        ' Yes saves silently before reloading. No lets the reload below replace _all, dropping the
        ' typed changes. Cancel restores the previous choice and leaves the data as it was.
        If HasUnsavedEdit() Then
            Dim ans As DialogResult = EduMsg.Show("고친 내용이 아직 저장되지 않았습니다. 저장하고 조회할까요?", _
                "고정시간 조회", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            If ans = DialogResult.Cancel Then
                ' Raising _loading keeps the restored index from re-entering this method through
                ' SelectedIndexChanged.
                _loading = True
                Try
                    ' Restores the previously loaded choice.
                    cbo학기.SelectedIndex = _hakkiIndex
                Finally
                    _loading = False
                End Try
                Exit Sub
            End If
            If ans = DialogResult.Yes Then SaveAll(True)
        End If
        _hakki = SelectedHakki()
        _hakkiIndex = cbo학기.SelectedIndex
        ' The calendar is reloaded before the rows, so stale flags in FillSheet use the current
        ' boundaries.
        LoadSchoolCalendar()
        LoadFromDb()
    End Sub

    Private Sub cbo교과_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbo교과.SelectedIndexChanged
        If _loading Then Exit Sub
        ' 설명: 교과를 바꾸면 고친 것을 먼저 _all에 되돌려 놓고 다시 그린다.
        WriteBackEdits()
        ' FillSheet rebuilds every row from _all, which is why edits are written back just before
        ' it.
        FillSheet()
    End Sub

    Private Function SelectedGrade() As Integer
        ' 설명: 학년은 이 반의 학년에 묶인다.
        Return _thak
    End Function

    ''' <summary>
    ''' Maps combo position to the semester label stored in the rows. Index 0 (all semesters) and no
    ''' selection both give "".
    ''' </summary>
    Private Function SelectedHakki() As String
        Select Case cbo학기.SelectedIndex
            Case 1 : Return "1학기"
            Case 2 : Return "2학기"
            Case Else : Return ""      ' 전체 학기
        End Select
    End Function

    Private Function SelectedSubject() As String
        Dim idx As Integer = cbo교과.SelectedIndex
        ' No selection or an out-of-range index counts as all subjects.
        If idx < 0 OrElse idx >= _subjKeys.Count Then Return ""
        Return _subjKeys(idx)
    End Function

    ' ===== DB 입출력 =====

    Private Sub LoadFromDb()
        ' 설명: 이 반의 학년 × 고른 학기(들) × 학년도로 Get교과고정시간을 불러 모은다. 학기 '전체'면 1·2학기 둘 다 부른다.
        Dim grades As New List(Of Integer) From {SelectedGrade()}
        ' Choosing all semesters queries both semesters and merges them into one table.
        Dim hakkis As New List(Of String)
        If SelectedHakki() = "" Then
            hakkis.Add("1학기")
            hakkis.Add("2학기")
        Else
            hakkis.Add(SelectedHakki())
        End If
        _all = Nothing
        Try
            For Each g In grades
                For Each hk In hakkis
                    Dim dt = EasyEduDb.Get교과고정시간(g, hk, _tyear, -1)
                    If dt Is Nothing Then Continue For
                    ' The first non-null table becomes _all, and later tables are merged in only
                    ' when they have rows. Any exception discards everything loaded so far, and
                    ' the sheet then shows its empty message.
                    If _all Is Nothing Then
                        _all = dt
                    ElseIf dt.Rows.Count > 0 Then
                        _all.Merge(dt)
                    End If
                Next
            Next
        Catch ex As Exception
            _all = Nothing
            EduMsg.Show("조회 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' The combo is rebuilt before FillSheet, so SelectedSubject already reflects the new
        ' subject list when rows are filtered.
        BuildSubjectCombo()
        FillSheet()
    End Sub

    ' ===== 학사일정 불러들이기 =====

    Private Sub LoadSchoolCalendar()
        ' 설명: 휴일 목록과, 학사일정의 시업식·방학식·개학식·종업식 날짜를 불러들인다.
        _holidays.Clear()
        Try
            ' A failing holiday lookup is swallowed, leaving the dictionary empty so only weekends
            ' and term boundaries flag dates. For a date listed twice the first name is kept, and
            ' an empty name is stored as "휴일".
            Dim hdt = EasyEduDb.Get공휴일(_thak)
            If hdt IsNot Nothing Then
                For Each hr As DataRow In hdt.Rows
                    Dim hd As Date
                    If ParseDate(SafeStr(hr, "날짜"), hd) Then
                        Dim hn As String = SafeStr(hr, "휴일명")
                        If Not _holidays.ContainsKey(hd.Date) Then _holidays(hd.Date) = If(hn = "", "휴일", hn)
                    End If
                Next
            End If
        Catch
        End Try

        Dim sch As DataTable = Nothing
        ' Calendar tables are tried for the class's grade, then 0, then 1, and the first non-empty
        ' one wins. A lookup that throws just moves on to the next key.
        For Each gk In {_thak, 0, 1}
            Try
                Dim s = EasyEduDb.Get학사일정(gk)
                If s IsNot Nothing AndAlso s.Rows.Count > 0 Then sch = s : Exit For
            Catch
            End Try
        Next
        ' Boundaries are reset before parsing, so items absent from the new calendar don't keep
        ' values from an earlier load.
        _시업식 = Nothing : _여름방학식 = Nothing : _여름개학식 = Nothing
        _겨울방학식 = Nothing : _겨울개학식 = Nothing : _종업식 = Nothing
        If sch Is Nothing Then Exit Sub
        For Each dr As DataRow In sch.Rows
            Dim sd As Date
            If Not ParseDate(SafeStr(dr, "날짜"), sd) Then Continue For
            ' Rows with other item names are ignored. If an item appears twice, the later row
            ' overwrites the earlier one.
            Select Case SafeStr(dr, "항목명").Trim()
                Case "시업식" : _시업식 = sd.Date
                Case "여름방학식" : _여름방학식 = sd.Date
                Case "여름개학식" : _여름개학식 = sd.Date
                Case "겨울방학식" : _겨울방학식 = sd.Date
                Case "겨울개학식" : _겨울개학식 = sd.Date
                Case "종업식" : _종업식 = sd.Date
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and the first hit gives the reason, so a holiday on a Saturday
    ''' reports "토요일". Boundary days themselves count as teaching days because every comparison is
    ''' strict. If summer vacation opens on one day and classes resume ten days later, both of those
    ''' days return "" and the nine days between return "여름방학".
    ''' </summary>
    Private Function 배치불가사유(ByVal d As Date) As String
        ' 설명: 지금 고정할 수 없는 날의 사유(없으면 ""). 주말 + 휴일 + 학기 시작 전 + 종업식 뒤 + 여름/겨울방학.
        d = d.Date
        If d.DayOfWeek = DayOfWeek.Sunday Then Return "일요일"
        If d.DayOfWeek = DayOfWeek.Saturday Then Return "토요일"
        If _holidays.ContainsKey(d) Then Return _holidays(d)
        If _시업식 <> Nothing AndAlso d < _시업식 Then Return "학기 시작 전"
        If _종업식 <> Nothing AndAlso d > _종업식 Then Return "종업식 이후"
        If _여름방학식 <> Nothing AndAlso _여름개학식 <> Nothing AndAlso _
           d > _여름방학식 AndAlso d < _여름개학식 Then Return "여름방학"
        If _겨울방학식 <> Nothing AndAlso _겨울개학식 <> Nothing AndAlso _
           d > _겨울방학식 AndAlso d < _겨울개학식 Then Return "겨울방학"
        Return ""
    End Function

    Private Sub BuildSubjectCombo()
        ' 설명: 교과 콤보를 불러온 자료의 과목으로 다시 짓고 건수를 뒤에 단다. 앞서 고른 교과를 지키고, 처음이면 미리 고른 교과를 쓴다.
        Dim keep As String = SelectedSubject()
        Dim subjects As New List(Of String)
        Dim counts As New Dictionary(Of String, Integer)
        If _all IsNot Nothing Then
            For Each rr As DataRow In _all.Rows
                Dim nm As String = SafeStr(rr, "과목")
                ' Rows with an empty subject count toward the total shown in the first item but
                ' get no subject item of their own.
                If nm = "" Then Continue For
                If Not counts.ContainsKey(nm) Then
                    counts(nm) = 0
                    subjects.Add(nm)
                End If
                counts(nm) += 1
            Next
        End If
        ' An ordinal sort keeps subject order independent of the current culture.
        subjects.Sort(AddressOf String.CompareOrdinal)

        _loading = True
        Try
            cbo교과.Items.Clear()
            _subjKeys.Clear()
            Dim total As Integer = If(_all Is Nothing, 0, _all.Rows.Count)
            ' Example: 5 rows, 3 of 국어 and 2 of 수학, yield items "전체 교과 (5건)", "국어 (3건)", "수학 (2건)"
            ' with keys "", "국어", "수학".
            cbo교과.Items.Add("전체 교과 (" & total & "건)")
            _subjKeys.Add("")
            For Each s In subjects
                cbo교과.Items.Add(s & " (" & counts(s) & "건)")
                _subjKeys.Add(s)
            Next
            ' The subject passed to the constructor wins once and is then cleared, so later
            ' rebuilds follow the user's own choice. A subject not found falls back to all
            ' subjects.
            If _initialSubject <> "" Then keep = _initialSubject : _initialSubject = ""
            Dim idx As Integer = _subjKeys.IndexOf(keep)
            cbo교과.SelectedIndex = If(idx >= 0, idx, 0)
        Finally
            _loading = False
        End Try
    End Sub

    ' ===== 날짜·교시로 줄 찾아가기 =====

    Public Sub 줄로이동(ByVal 날짜 As String, ByVal 교시 As Integer)
        ' 설명: 주어진 날짜(와 교시)의 줄을 찾아 활성 셀로 삼고 보이게 한다.
        Try
            ' BeginInvoke queues the search on the UI thread, so it runs after work already
            ' pending, such as the initial load. If the window handle doesn't exist yet, the call
            ' throws and is silently ignored.
            BeginInvoke(New UiCallback(
                Sub()
                    Try
                        If fp1.Sheets.Count = 0 Then Exit Sub
                        Dim sh As FarPoint.Win.Spread.SheetView = fp1.Sheets(0)
                        Dim want As Date
                        If Not Date.TryParse(날짜, want) Then Exit Sub
                        ' Matching uses the visible label, not the raw date in the Tag. A label
                        ' like "3.4(월)  ⚠ …" is cut at the parenthesis and compared with month.day
                        ' of the requested date, so the year isn't compared. A label carrying a
                        ' year prefix such as "25.3.4" does not match.
                        Dim tail As String = want.Month & "." & want.Day
                        For i As Integer = 0 To sh.RowCount - 1
                            Dim cell As String = (If(sh.Cells(i, C_날짜).Value, "")).ToString().Trim()
                            If cell = "" Then Continue For
                            Dim core As String = cell
                            Dim paren As Integer = core.IndexOf("("c)
                            If paren > 0 Then core = core.Substring(0, paren).Trim()
                            If core <> tail Then Continue For
                            Dim p As Integer = 0
                            Integer.TryParse((If(sh.Cells(i, C_교시).Value, "")).ToString().Replace("교시", "").Trim(), p)
                            ' A period of 0 or less, or a cell whose period can't be read, matches
                            ' any period, so the first row of that date is chosen.
                            If 교시 > 0 AndAlso p > 0 AndAlso p <> 교시 Then Continue For
                            Try
                                sh.SetActiveCell(i, C_날짜)
                                ' The selection spans every column so the whole row is
                                ' highlighted. Only the first matching row is used.
                                sh.AddSelection(i, 0, 1, sh.ColumnCount)
                                fp1.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Center, FarPoint.Win.Spread.HorizontalPosition.Left)
                                fp1.Focus()
                            Catch
                            End Try
                            Exit For
                        Next
                    Catch
                    End Try
                End Sub))
        Catch
        End Try
    End Sub

    Private Sub FillSheet()
        ' 설명: 표를 다시 그린다 — 교과로 거른 줄을 순서대로 펼친다. 학년·학기·과목 묶음이 바뀌면 구분선을 긋는다.
        Dim sh As FarPoint.Win.Spread.SheetView = fp1.Sheets(0)
        Dim cellBorder As New FarPoint.Win.LineBorder(Color.FromArgb(190, 205, 220), 1)
        Dim subj As String = SelectedSubject()

        ' Both counters are recomputed on every redraw, so they describe only the rows shown under
        ' the current subject filter.
        _view.Clear()
        _staleCount = 0
        _oldYearCount = 0
        If _all IsNot Nothing Then
            For i As Integer = 0 To _all.Rows.Count - 1
                If subj <> "" AndAlso SafeStr(_all.Rows(i), "과목") <> subj Then Continue For
                _view.Add(i)
            Next
        End If

        ' 빈 자료 안내용 병합 칸 지우기
        Try
            ' Removes the message span left by an earlier empty redraw; when no span exists the
            ' failure is ignored.
            sh.RemoveSpanCell(1, C_학기)
        Catch
        End Try

        sh.RowCount = 1     ' 머리줄만(0)
        If _view.Count = 0 Then
            sh.RowCount = 2
            ' Joins columns 1 to 8 of row 1 into one cell for the message. The text tells an empty
            ' load apart from a subject with no rows.
            sh.AddSpanCell(1, C_학기, 1, 8)
            sh.Cells(1, C_학기).Value = If(_all Is Nothing OrElse _all.Rows.Count = 0, _
                "(고정된 시간이 없습니다)", "(고른 교과에 고정된 시간이 없습니다)")
            sh.Cells(1, C_학기).ForeColor = Color.FromArgb(120, 130, 140)
            sh.Cells(1, C_학기).BackColor = Color.White
            sh.Cells(1, C_학기).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            sh.Rows(1).Height = 48
            ' The counters and the stale button are still refreshed before the early exit, so they
            ' reflect the empty view.
            UpdateCountLabels()
            Exit Sub
        End If
        sh.RowCount = _view.Count + 1

        Dim cur As Integer = 1
        Dim prevKey As String = ""
        For Each di In _view
            Dim rr As DataRow = _all.Rows(di)
            Dim datev As String = SafeStr(rr, "날짜")

            ' 날짜칸: (작년 날이면 "25." 덧붙임) M.D(요일)
            Dim datelabel As String = datev        ' 해석하지 못한 날짜는 그대로 보인다
            Dim isOldYear As Boolean = False
            Try
                Dim nd As Date
                Dim lkty As Integer = 0
                ' A _tyear that isn't a positive number turns the earlier-year check off.
                Integer.TryParse(_tyear, lkty)
                If DateTime.TryParse(datev, nd) Then
                    isOldYear = (lkty > 0 AndAlso nd.Year < lkty)
                    ' A date from a year before _tyear shows its two-digit year first, as in
                    ' "25.3.4(화)". A date inside the school year shows as "3.4(화)".
                    datelabel = (If(isOldYear, (nd.Year Mod 100).ToString() & ".", "")) & _
                        nd.Month & "." & nd.Day & "(" & GetKoreanDayOfWeek(nd.DayOfWeek) & ")"
                End If
            Catch
            End Try

            Dim stale As String = ""
            Try
                Dim sd As Date
                ' ParseDate is more lenient than the DateTime.TryParse above, so a dotted or
                ' slashed date can still be flagged even when its label stays raw.
                If ParseDate(datev, sd) Then stale = 배치불가사유(sd)
            Catch
            End Try
            ' An earlier-year date replaces any calendar reason. Such a row is counted twice: in
            ' _oldYearCount for the move button and in _staleCount for the warning.
            If isOldYear Then stale = "작년 날짜" : _oldYearCount += 1
            If stale <> "" Then
                _staleCount += 1
                datelabel &= "  ⚠ " & stale
            End If

            sh.Cells(cur, C_학년).Value = SafeStr(rr, "학년") & "학년"
            sh.Cells(cur, C_학기).Value = SafeStr(rr, "학기")
            sh.Cells(cur, C_날짜).Value = datelabel
            ' The Tag keeps the stored date text, because the visible label carries prefixes and
            ' warnings.
            sh.Cells(cur, C_날짜).Tag = datev          ' 원본 날짜
            sh.Cells(cur, C_요일).Value = SafeStr(rr, "요일")
            sh.Cells(cur, C_교시).Value = SafeStr(rr, "교시")
            sh.Cells(cur, C_교과).Value = SafeStr(rr, "과목")
            sh.Cells(cur, C_단원).Value = SafeStr(rr, "단원명")
            sh.Cells(cur, C_주제).Value = SafeStr(rr, "학습내용")
            sh.Cells(cur, C_순번).Value = SafeStr(rr, "순번")
            sh.Cells(cur, C_코드).Value = SafeStr(rr, "과목코드")
            ' WriteBackEdits, HasUnsavedEdit and btn선택행삭제 read this Tag to reach the DataRow, so
            ' it is set on every data row.
            sh.Cells(cur, C_코드).Tag = di     ' 이 줄의 _all 행번호

            ' 색 — 글은 모두 먹빛 + 흰 바닥 + 가는 테두리.
            '   고칠 수 있는 단원명/학습주제만 옅은 노란 바탕.
            '   학사일정으로 수업이 없는 날이면 날짜칸을 붉게.
            Dim subjectKey As String = SafeStr(rr, "과목코드")

            ' The group key is grade, semester and subject code. A divider is drawn only where
            ' consecutive rows differ, and rows keep _all's order rather than being regrouped
            ' here.
            Dim rowKey As String = SafeStr(rr, "학년") & "|" & SafeStr(rr, "학기") & "|" & subjectKey
            For c As Integer = 0 To COLS - 1
                sh.Cells(cur, c).ForeColor = FIXED_TEXT
                sh.Cells(cur, c).BackColor = Color.White
                sh.Cells(cur, c).Border = cellBorder
                sh.Cells(cur, c).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            Next
            sh.Cells(cur, C_단원).BackColor = Color.FromArgb(255, 253, 235)
            sh.Cells(cur, C_주제).BackColor = Color.FromArgb(255, 253, 235)
            If stale <> "" Then
                sh.Cells(cur, C_날짜).ForeColor = STALE_TEXT
                sh.Cells(cur, C_날짜).BackColor = STALE_BG
                sh.Cells(cur, C_날짜).Font = STALE_FONT  ' 강조
            End If
            ' 학년·학기·과목 묶음이 바뀌면 구분선
            If prevKey <> "" AndAlso prevKey <> rowKey Then
                ' Stops at COLS - 2, leaving the hidden code column out. The replacement border
                ' draws only the top edge.
                For C As Integer = 0 To COLS - 2
                    sh.Cells(cur, C).Border = New FarPoint.Win.LineBorder(Color.FromArgb(180, 190, 200), 1, False, True, False, False)
                Next
            End If
            prevKey = rowKey
            For Each c As Integer In {C_학년, C_학기, C_날짜, C_요일, C_교시, C_교과, C_순번}
                sh.Cells(cur, c).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            Next
            sh.Rows(cur).Height = 38
            cur += 1
        Next

        ' 올해 날짜로 옮기기 단추의 보임
        Try
            ' The button shows only when at least one displayed row has an earlier-year date. Its
            ' count covers the displayed rows.
            btn올해이동.Visible = _oldYearCount > 0
            If _oldYearCount > 0 Then btn올해이동.Text = "올해 날짜로 옮기기 (" & _oldYearCount & "건)"
        Catch
        End Try
        UpdateCountLabels()
    End Sub

    Private Sub UpdateCountLabels()
        ' 설명: 건수 표시와 안내 줄, 어긋난 고정 단추를 고친다.
        Dim allN As Integer = If(_all Is Nothing, 0, _all.Rows.Count)
        ' With no rows hidden by the subject filter, only the plain total is shown. Otherwise the
        ' hint says saving covers every loaded row, not just the visible ones.
        If _view.Count = allN Then
            lblCount.Text = "총 " & allN & "건"
            lbl조회안내.Text = ""
        Else
            lblCount.Text = _view.Count & "건 / 총 " & allN & "건"
            lbl조회안내.Text = "조회한 " & allN & "건 가운데 " & _view.Count & "건만 보이는 중 (저장은 조회한 전체에 적용됩니다)"
        End If
        ' A stale warning replaces the filter hint in the same label and recolours it.
        If _staleCount > 0 Then
            lbl조회안내.ForeColor = STALE_TEXT
            lbl조회안내.Text = "⚠ " & _staleCount & "건은 지금 학사일정으로는 수업이 없는 날입니다(붉은 날짜) — 시간표에 배치되지 않습니다"
        Else
            lbl조회안내.ForeColor = Color.FromArgb(120, 130, 142)
        End If
        btn어긋난고정.Visible = _staleCount > 0
        btn어긋난고정.Text = "어긋난 고정 " & _staleCount & "건 정리"
    End Sub

    Private Sub btn어긋난고정_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn어긋난고정.Click
        ' 설명: 수업이 없는 날(배치불가)에 묶인 고정을 한 번에 푼다.
        If _all Is Nothing OrElse _all.Rows.Count = 0 Then Exit Sub
        Dim targets As New List(Of Integer)
        Dim sAct As New StringBuilder()
        ' Scans all of _all, not only the filtered view, and collects rows whose date the calendar
        ' rejects. Earlier-year dates without a calendar reason aren't collected here.
        For i As Integer = 0 To _all.Rows.Count - 1
            Dim sd As Date
            If Not ParseDate(SafeStr(_all.Rows(i), "날짜"), sd) Then Continue For
            Dim r0 As String = 배치불가사유(sd)
            If r0 = "" Then Continue For
            targets.Add(i)
            If sAct.Length < 600 Then sAct.AppendLine("  · " & sd.ToString("M.d") & " " & SafeStr(_all.Rows(i), "교시") & "교시 " & SafeStr(_all.Rows(i), "과목") & "  (" & r0 & ")")
        Next
        If targets.Count = 0 Then Exit Sub
        Dim msg As String = "수업 없는 날에 묶인 고정 " & targets.Count & "건을 풉니다. 계속할까요?"
        If EduMsg.Show(msg, "어긋난 고정 정리", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub
        ' Edits are written back first, so the remaining rows keep typed changes when FillSheet
        ' redraws them.
        WriteBackEdits()
        targets.Sort()
        targets.Reverse()                ' 뒤에서부터 지워 앞 번호가 흐트러지지 않게
        Dim cnt As Integer = 0
        For Each ai As Integer In targets
            Try
                Dim dr As DataRow = _all.Rows(ai)
                Dim gr As Integer = 0 : Integer.TryParse(SafeStr(dr, "학년"), gr)
                Dim pe As Integer = 0 : Integer.TryParse(SafeStr(dr, "교시"), pe)
                Dim hk As String = SafeStr(dr, "학기") : If hk = "" Then hk = _hakki
                Dim dv As String = SafeStr(dr, "날짜")
                ' A row leaves _all even when its grade, period or date can't be read. It counts
                ' toward cnt only when the database delete was called, and that delete uses the
                ' form's class _tban.
                If gr > 0 AndAlso pe > 0 AndAlso dv <> "" Then EasyEduDb.Delete교과고정시간(gr, hk, _tyear, dv, pe, _tban) : cnt += 1
                _all.Rows.RemoveAt(ai)
            Catch
            End Try
        Next
        ' After RemoveAt the sheet's Tags point at shifted indices. That is why the combo and
        ' sheet are rebuilt right after the listeners are notified.
        NotifyCurriChanged()
        BuildSubjectCombo()
        FillSheet()
        EduMsg.Show(cnt & "건의 고정을 풀었습니다.", "어긋난 고정 정리", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub WriteBackEdits()
        ' 설명: 화면에서 고친 단원명·학습주제를 _all 줄에 되돌려 놓는다. 줄마다 둔 _all 행번호(Tag)로 찾는다.
        If _all Is Nothing Then Exit Sub
        Try
            Dim sh As FarPoint.Win.Spread.SheetView = fp1.Sheets(0)
            ' Walks the sheet rows and reaches _all through each row's Tag. A row whose Tag can't
            ' be converted, or whose index falls outside _all, is skipped.
            For r As Integer = 1 To sh.RowCount - 1
                Dim ai As Integer = -1
                Try
                    ai = CInt(sh.Cells(r, C_코드).Tag)
                Catch
                    Continue For
                End Try
                If ai < 0 OrElse ai >= _all.Rows.Count Then Continue For
                Dim dr As DataRow = _all.Rows(ai)
                Dim nu As String = If(sh.Cells(r, C_단원).Value, "").ToString()        ' 단원명(열 6)
                Dim nt As String = If(sh.Cells(r, C_주제).Value, "").ToString()        ' 학습주제(열 7)
                ' Cells are compared as text and assigned only when they differ, so unchanged rows
                ' keep their DataRow state.
                If SafeStr(dr, "단원명") <> nu Then dr("단원명") = nu
                If SafeStr(dr, "학습내용") <> nt Then dr("학습내용") = nt
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Runs the same scan as WriteBackEdits but changes nothing and returns True at the first
    ''' difference. Any error counts as no unsaved edits.
    ''' </summary>
    Private Function HasUnsavedEdit() As Boolean
        ' 설명: 화면의 고침이 아직 _all에 반영되지 않았는가.
        If _all Is Nothing Then Return False
        Try
            Dim sh As FarPoint.Win.Spread.SheetView = fp1.Sheets(0)
            For r As Integer = 1 To sh.RowCount - 1
                Dim ai As Integer = -1
                Try
                    ai = CInt(sh.Cells(r, C_코드).Tag)
                Catch
                    Continue For
                End Try
                If ai < 0 OrElse ai >= _all.Rows.Count Then Continue For
                Dim dr As DataRow = _all.Rows(ai)
                If SafeStr(dr, "단원명") <> If(sh.Cells(r, C_단원).Value, "").ToString() Then Return True
                If SafeStr(dr, "학습내용") <> If(sh.Cells(r, C_주제).Value, "").ToString() Then Return True
            Next
        Catch
        End Try
        Return False
    End Function

    Private Sub btn저장_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn저장.Click
        SaveAll(False)
    End Sub

    Private Sub SaveAll(ByVal silent As Boolean)
        ' 설명: 불러온 자료 전체를 DB에 다시 저장한다. silent면 안내 글 생략.
        Try
            ' Writing back first means a save always includes what was typed on screen.
            WriteBackEdits()
            If _all Is Nothing OrElse _all.Rows.Count = 0 Then
                If Not silent Then EduMsg.Show("저장할 자료가 없습니다.", "저장", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim cn As Integer = 0
            ' Every row in _all is saved, including rows hidden by the subject filter. Rows
            ' without a date, a positive period or a positive grade are skipped and not counted. A
            ' blank semester falls back to _hakki.
            For Each rr As DataRow In _all.Rows
                Dim nd As String = SafeStr(rr, "날짜")
                Dim pt As Integer = 0
                Integer.TryParse(SafeStr(rr, "교시"), pt)
                If nd = "" OrElse pt <= 0 Then Continue For
                ' 학년이 비었으면 건너뜀
                Dim gu As Integer = 0
                Integer.TryParse(SafeStr(rr, "학년"), gu)
                If gu <= 0 Then Continue For
                Dim hk As String = SafeStr(rr, "학기")
                If hk = "" Then hk = _hakki
                Dim od As Integer = 0
                Integer.TryParse(SafeStr(rr, "순번"), od)
                EasyEduDb.Save교과고정시간(gu, hk, _tyear, nd, SafeStr(rr, "요일"), pt, _
                    SafeStr(rr, "과목"), SafeStr(rr, "과목코드"), SafeStr(rr, "단원명"), _
                    SafeStr(rr, "학습내용"), od, 0)
                cn += 1
            Next
            ' Listeners are notified only when at least one row was sent to the database.
            If cn > 0 Then NotifyCurriChanged()
            If Not silent Then EduMsg.Show(cn & "건 저장 완료", "저장", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            EduMsg.Show("저장 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btn선택행삭제_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn선택행삭제.Click
        ' 설명: 고른 고정 줄을 풀어 DB에서 지운다 — 날짜·교시·반(_tban)으로 한 줄만.
        Dim sh As FarPoint.Win.Spread.SheetView = fp1.Sheets(0)
        ' Row 0 is the header, and with an empty view row 1 holds only the message, so both cases
        ' do nothing.
        Dim cur As Integer = sh.ActiveRowIndex
        If cur < 1 OrElse _view.Count = 0 Then Exit Sub
        Dim ai As Integer = -1
        Try
            ai = CInt(sh.Cells(cur, C_코드).Tag)
        Catch
            Exit Sub
        End Try
        If ai < 0 OrElse _all Is Nothing OrElse ai >= _all.Rows.Count Then Exit Sub
        Dim dr As DataRow = _all.Rows(ai)
        Dim msg As String = "「" & SafeStr(dr, "학년") & "학년 " & SafeStr(dr, "학기") & " " & _
            SafeStr(dr, "날짜") & " " & SafeStr(dr, "교시") & "교시 " & SafeStr(dr, "과목") & "」" & vbCrLf & "고정을 풀까요?"
        If EduMsg.Show(msg, "고정 해제", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub
        ' Writing back before the removal keeps typed changes in the other rows. The target row is
        ' read again afterwards.
        WriteBackEdits()
        Dim dr2 As DataRow = _all.Rows(ai)
        Dim dv As String = SafeStr(dr2, "날짜")
        Dim pe As Integer = 0
        Integer.TryParse(SafeStr(dr2, "교시"), pe)
        Dim gu2 As Integer = 0
        Integer.TryParse(SafeStr(dr2, "학년"), gu2)
        Dim hk2 As String = SafeStr(dr2, "학기")
        If hk2 = "" Then hk2 = _hakki
        ' The database delete runs only with a date, a positive period and a positive grade, and
        ' it targets the form's class _tban. The local row is removed either way.
        If dv <> "" AndAlso pe > 0 AndAlso gu2 > 0 Then EasyEduDb.Delete교과고정시간(gu2, hk2, _tyear, dv, pe, _tban)
        ' Removing shifts every later _all index, so the combo and sheet are rebuilt at once to
        ' refresh each row's Tag.
        _all.Rows.RemoveAt(ai)
        NotifyCurriChanged()
        BuildSubjectCombo()
        FillSheet()
    End Sub

    Private Sub NotifyCurriChanged()
        ' 설명: 고정이 바뀌었음을 교육과정 쪽에 알린다.
        Try
            ' A failure while notifying is swallowed, so it never reaches the button handler that
            ' made the change.
            EasyEduDb.Raise교육과정Changed(_thak)
        Catch
        End Try
    End Sub

    Private Sub btn닫기_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn닫기.Click
        Me.Close()
    End Sub

    ''' <summary>요일 글자(월~일)를 DayOfWeek로 푼다.</summary>
    Private Shared Function 요일에서번호(ByVal s As String) As DayOfWeek?
        ' Reverses GetKoreanDayOfWeek. Nothing or unknown text gives Nothing, which the move
        ' handler turns into an empty day list.
        Select Case If(s, "").Trim()
            Case "월" : Return DayOfWeek.Monday
            Case "화" : Return DayOfWeek.Tuesday
            Case "수" : Return DayOfWeek.Wednesday
            Case "목" : Return DayOfWeek.Thursday
            Case "금" : Return DayOfWeek.Friday
            Case "토" : Return DayOfWeek.Saturday
            Case "일" : Return DayOfWeek.Sunday
            Case Else : Return Nothing
        End Select
    End Function

    ''' <summary>학기의 수업일 가운데 그 요일이면서 지금 배치할 수 있는 날을 시간순으로 준다.
    ''' 시업식~여름방학식(1학기)/여름개학식~종업식(2학기) 사이에서 배치불가일을 뺀다. 경계 날짜가 없으면 빈 목록.</summary>
    Private Function 올해수업일들(ByVal hakki As String, ByVal dow As DayOfWeek) As List(Of Date)
        Dim lst As New List(Of Date)
        Dim st As Date, en As Date
        ' Any semester value other than "2학기", including "", uses the first-semester range.
        If hakki = "2학기" Then
            st = _여름개학식 : en = _종업식
        Else
            st = _시업식 : en = _여름방학식
        End If
        ' A missing boundary or a range that runs backwards yields no days at all.
        If st = Nothing OrElse en = Nothing OrElse en < st Then Return lst
        Dim d As Date = st
        ' Both ends are inclusive. Holidays, weekends and the winter vacation inside the range are
        ' removed by 배치불가사유.
        While d <= en
            If d.DayOfWeek = dow AndAlso 배치불가사유(d) = "" Then lst.Add(d)
            d = d.AddDays(1)
        End While
        Return lst
    End Function

    ''' <summary>작년 날짜로 남은 고정을 같은 학기·요일의 올해 수업일로 차례대로 옮긴다.
    ''' 올해 수업일이 모자라면 남는 건은 그대로 둔다.</summary>
    Private Sub btn올해이동_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn올해이동.Click
        If _all Is Nothing OrElse _all.Rows.Count = 0 Then Exit Sub
        Dim YR As Integer = 0
        Integer.TryParse(_tyear, YR)
        ' Without a numeric school year there is no cutoff year to compare with.
        If YR <= 0 Then Exit Sub
        ' 작년에 앉은 줄을 먼저 모은다
        Dim targets As New List(Of Tuple(Of Integer, Date))
        For i As Integer = 0 To _all.Rows.Count - 1
            Dim od As Date
            If Not ParseDate(SafeStr(_all.Rows(i), "날짜"), od) Then Continue For
            ' A row counts when its year is below _tyear, so rows two or more years old are
            ' included as well.
            If od.Year < YR Then targets.Add(Tuple.Create(i, od.Date))
        Next
        If targets.Count = 0 Then EduMsg.Show("작년 날짜로 남은 고정이 없습니다.", "올해 날짜로 옮기기", MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Sub
        ' 학사일정에 시업식이 없으면 올해 수업일을 셀 수 없다
        If _시업식 = Nothing Then
            ' Only 시업식 is required here. The second-semester range depends on other boundaries,
            ' and it is simply empty when they are missing.
            EduMsg.Show("학사일정(시업식)이 없어 올해 수업일을 셀 수 없습니다.", "올해 날짜로 옮기기", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        If EduMsg.Show("작년 날짜 " & targets.Count & "건을 올해(" & YR & "년) 수업일로 옮길까요?" & vbCrLf & _
            "같은 학기·요일 차례대로 다시 앉힙니다. 자리가 모자라면 남는 건은 그대로 둡니다.", _
            "올해 날짜로 옮기기", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub
        ' Edits are written back so the rows saved at new dates carry the typed unit name and
        ' topic.
        WriteBackEdits()
        ' 학기·요일로 묶는다 — 학기가 비었으면 지금 학기
        Dim buckets As New Dictionary(Of String, List(Of Tuple(Of Integer, Date)))(StringComparer.Ordinal)
        For Each t In targets
            Dim dr As DataRow = _all.Rows(t.Item1)
            Dim hk As String = SafeStr(dr, "학기") : If hk = "" Then hk = _hakki
            ' The bucket key is semester plus the weekday of the old date, such as "1학기|월". A
            ' blank semester uses _hakki.
            Dim bk As String = hk & "|" & GetKoreanDayOfWeek(t.Item2.DayOfWeek)
            If Not buckets.ContainsKey(bk) Then buckets(bk) = New List(Of Tuple(Of Integer, Date))
            buckets(bk).Add(t)
        Next
        Dim did As Integer = 0, skipped As Integer = 0
        For Each kv In buckets
            ' The k-th oldest row of a bucket gets the k-th available day this year. With 18
            ' usable Mondays and 20 old Monday rows, the last two are skipped and keep their old
            ' dates.
            kv.Value.Sort(Function(a, b) a.Item2.CompareTo(b.Item2))     ' 옛 날짜 차례대로 앉힌다
            Dim parts() As String = kv.Key.Split("|"c)
            Dim dowv = 요일에서번호(parts(1))
            Dim days As List(Of Date) = If(dowv.HasValue, 올해수업일들(parts(0), dowv.Value), New List(Of Date))
            For idx As Integer = 0 To kv.Value.Count - 1
                ' Rows beyond the available days only increment skipped. Their DataRow and
                ' database record stay unchanged.
                If idx >= days.Count Then skipped += 1 : Continue For    ' 자리 모자람 — 남는 건은 그대로
                Dim dr As DataRow = _all.Rows(kv.Value(idx).Item1)
                Dim od As String = SafeStr(dr, "날짜"), pe As Integer = 0, gu As Integer = 0
                Integer.TryParse(SafeStr(dr, "교시"), pe) : Integer.TryParse(SafeStr(dr, "학년"), gu)
                ' Delete and save use the row's own class value, not _tban. A missing or
                ' non-numeric class gives 0.
                Dim cl As Integer = 0 : Integer.TryParse(SafeStr(dr, "반"), cl)   ' 그 줄의 반
                If pe <= 0 OrElse gu <= 0 Then skipped += 1 : Continue For
                ' New dates are stored as yyyy-MM-dd, and the weekday text is recomputed from the
                ' new date.
                Dim nd As Date = days(idx), nds As String = nd.ToString("yyyy-MM-dd")
                Dim od2 As Integer = 0 : Integer.TryParse(SafeStr(dr, "순번"), od2)
                Try
                    ' The record at the old date, period and class is deleted before the full
                    ' record is saved at the new date. The DataRow is updated only when both calls
                    ' return without throwing; otherwise the row counts as skipped.
                    EasyEduDb.Delete교과고정시간ThisBan(gu, parts(0), _tyear, od, pe, cl)
                    EasyEduDb.Save교과고정시간Full(gu, parts(0), _tyear, nds, GetKoreanDayOfWeek(nd.DayOfWeek), pe, SafeStr(dr, "과목"), SafeStr(dr, "과목코드"), SafeStr(dr, "단원명"), SafeStr(dr, "학습내용"), od2, SafeStr(dr, "차시"), SafeStr(dr, "쪽수"), SafeStr(dr, "준비물"), SafeStr(dr, "평가계획"), SafeStr(dr, "관련영역1"), SafeStr(dr, "관련영역2"), SafeStr(dr, "관련영역3"), SafeStr(dr, "비고"), cl)
                    dr("날짜") = nds
                    Try : dr("요일") = GetKoreanDayOfWeek(nd.DayOfWeek) : Catch : End Try
                    did += 1
                Catch
                    skipped += 1
                End Try
            Next
        Next
        If did > 0 Then NotifyCurriChanged()
        ' The combo and sheet are rebuilt even when nothing moved, so counts and labels match
        ' _all.
        BuildSubjectCombo()                       ' 건수 다시 셈
        FillSheet()
        EduMsg.Show(did & "건을 올해 날짜로 옮겼습니다." & If(skipped > 0, vbCrLf & skipped & "건은 올해 수업일이 모자라 그대로 두었습니다.", ""), _
            "올해 날짜로 옮기기", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Tries the current culture's parse first. On failure, dots and slashes are turned into dashes
    ''' and leading or trailing dashes are stripped, so a year.month.day. value with a trailing dot
    ''' is retried in dash form. Blank or Nothing input returns False.
    ''' </summary>
    Private Shared Function ParseDate(ByVal sVal As String, ByRef d As Date) As Boolean
        Dim s As String = If(sVal, "").Trim()
        If s = "" Then Return False
        If Date.TryParse(s, d) Then Return True
        s = s.Replace("."c, "-"c).Replace("/"c, "-"c).Trim("-"c)
        Return Date.TryParse(s, d)
    End Function

    ''' <summary>
    ''' Returns "" for a null row, a missing column, DBNull or any read error, so callers compare
    ''' and parse without null checks. A real empty value and a missing column look the same to
    ''' callers.
    ''' </summary>
    Private Shared Function SafeStr(ByVal dr As DataRow, ByVal col As String) As String
        Try
            If dr Is Nothing OrElse Not dr.Table.Columns.Contains(col) Then Return ""
            If IsDBNull(dr(col)) Then Return ""
            Return dr(col).ToString()
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Gives the one-character weekday used both in date labels and as the stored 요일 value; 요일에서번호
    ''' maps it back.
    ''' </summary>
    Private Shared Function GetKoreanDayOfWeek(ByVal dow As DayOfWeek) As String
        Select Case dow
            Case DayOfWeek.Monday : Return "월"
            Case DayOfWeek.Tuesday : Return "화"
            Case DayOfWeek.Wednesday : Return "수"
            Case DayOfWeek.Thursday : Return "목"
            Case DayOfWeek.Friday : Return "금"
            Case DayOfWeek.Saturday : Return "토"
            Case DayOfWeek.Sunday : Return "일"
            Case Else : Return ""
        End Select
    End Function
End Class
End Namespace
