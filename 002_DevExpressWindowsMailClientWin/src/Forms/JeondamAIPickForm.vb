' Lets the user pick which teachers to reassign and with what limits, runs an automatic assignment
' in the background, and returns the chosen result to the caller. The constructor builds the sheet
' (표만들기) and fills it from the current allocations (현재배정채우기). 조건모으기 turns the sheet into the
' _대상/_목표/_과목/_학년 filters, and the optional typed request becomes a constraint through 말조건서버.
' btnAssign_Click runs JeondamHoursCalc.AI배정 on clones, so _teachers stays untouched and each
' retry starts from the same input. With a 본표미리그리기 callback the result is previewed on the main
' sheet and the form folds (접기); FormClosing calls 본표복원 unless the result was applied.
Imports System.Text
Imports System.Text.Json
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class JeondamAIPickForm
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Sheet column indexes. The six grade checkbox columns run from COL_G1 (7) to 12, so COL_COUNT
    ''' is 13.
    ''' </summary>
    Private Const COL_PICK = 0
    Private Const COL_ID = 1
    Private Const COL_NOW = 2
    Private Const COL_NOWTIME = 3
    Private Const COL_RESULT = 4
    Private Const COL_TGT = 5
    Private Const COL_SUBJ = 6
    Private Const COL_G1 = 7
    Private Const COL_COUNT = 13

    ''' <summary>
    ''' Original allocations in sheet row order; row r always describes _teachers(r). They are read
    ''' but never modified here.
    ''' </summary>
    Private ReadOnly _teachers As List(Of JeondamHoursCalc.TeacherAlloc)
    Private ReadOnly _cm As Dictionary(Of Integer, Integer)

    ''' <summary>
    ''' Starts True so sheet and checkbox events raised while the constructor fills the grid are
    ''' ignored. Bulk updates set it again while they run.
    ''' </summary>
    Private _채우는중 As Boolean = True
    ''' <summary>
    ''' True while an assignment runs. It blocks re-entry into btnAssign_Click and user closing of
    ''' the form.
    ''' </summary>
    Private _돌리는중 As Boolean = False

    Private _runCount As Integer = 0

    ''' <summary>
    ''' Filters captured by 조건모으기 for the next run. Each dictionary is Nothing rather than empty
    ''' when no row set that kind of limit.
    ''' </summary>
    Private _대상 As HashSet(Of String) = Nothing
    Private _목표 As Dictionary(Of String, Integer) = Nothing
    Private _과목 As Dictionary(Of String, List(Of String)) = Nothing
    Private _학년 As Dictionary(Of String, List(Of Integer)) = Nothing

    ''' <summary>
    ''' Last clone set produced by AI배정 and its 담임실수업편차 score. They stay Nothing and -1 until the
    ''' first successful run.
    ''' </summary>
    Private _결과 As List(Of JeondamHoursCalc.TeacherAlloc) = Nothing
    Private _편차 As Double = -1

    ''' <summary>
    ''' Optional callbacks from the owner: one draws a candidate result on the main sheet, the other
    ''' undoes that drawing.
    ''' </summary>
    Public Property 본표미리그리기 As Action(Of List(Of JeondamHoursCalc.TeacherAlloc)) = Nothing
    Public Property 본표복원 As Action = Nothing
    ''' <summary>
    ''' True after a result has been drawn through 본표미리그리기 and not yet applied. FormClosing uses it
    ''' to decide whether 본표복원 is needed.
    ''' </summary>
    Private _미리보기중 As Boolean = False
    Private _접힘 As Boolean = False
    ''' <summary>
    ''' Form bounds saved by 접기 before folding, so btnEditCond_Click can restore the full-size
    ''' window.
    ''' </summary>
    Private _펼친바운즈 As Rectangle = Rectangle.Empty
    Private Declare Unicode Function SendMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal msg As Integer,
        ByVal wParam As IntPtr, ByVal lParam As String) As IntPtr
    ''' <summary>
    ''' Windows message that sets the grey placeholder text of an edit control. It is sent to
    ''' txtTalk in the constructor.
    ''' </summary>
    Private Const EM_SETCUEBANNER As Integer = &H1501
    ''' <summary>
    ''' Placeholder shown in a subject cell with no choice. 과목파싱 treats it as an empty list.
    ''' </summary>
    Private Const SUBJ_HINT As String = "선택 가능"

    ''' <summary>
    ''' Subjects offered in the subject picker popup. Its length (9) also sets the popup height.
    ''' </summary>
    Private Shared ReadOnly 과목풀 As String() = {"영어", "과학", "체육", "도덕", "음악", "실과", "미술", "즐생", "창(자)"}

    Public ReadOnly Property 결과교사들 As List(Of JeondamHoursCalc.TeacherAlloc)
        Get
            ' The result is exposed only when the dialog closed with OK, which only btnApply_Click
            ' sets. After Cancel or closing the window the caller gets Nothing.
            Return If(DialogResult = System.Windows.Forms.DialogResult.OK, _결과, Nothing)
        End Get
    End Property

    Public ReadOnly Property 결과편차 As Double
        Get
            Return _편차
        End Get
    End Property

    ''' <summary>
    ''' Null arguments become empty collections, so the methods below never check _teachers or _cm
    ''' for Nothing.
    ''' </summary>
    Public Sub New(teachers As List(Of JeondamHoursCalc.TeacherAlloc),
                   classMap As Dictionary(Of Integer, Integer))
        InitializeComponent()
        ' Icon loading and the cue banner are cosmetic, so their failures are swallowed and the
        ' form still opens.
        Try
            Icon = EduAppIcon.앱아이콘(32)
        Catch
        End Try
        _teachers = If(teachers, New List(Of JeondamHoursCalc.TeacherAlloc))
        _cm = If(classMap, New Dictionary(Of Integer, Integer))
        표만들기()
        현재배정채우기()
        Try
            SendMessage(txtTalk.Handle, EM_SETCUEBANNER, New IntPtr(1), "예: 체육은 한 사람이 다 맡게 · A교사와 B교사 시간 똑같이")
        Catch
        End Try
        Try
            ' Sizes the window to fit the rows: at least 5 rows of 34 px (the row height set in
            ' 표만들기), plus header and padding. With 3 teachers that is 54 + 5*34 + 8 = 232 px for
            ' the grid. The total is capped at the primary screen's working height minus 60.
            Dim 희망칸 = 54 + Math.Max(5, _teachers.Count) * 34 + 8
            Dim 희망창 = headerPanel.Height + pnlTalk.Height + bottomPanel.Height + 희망칸
            Dim 한도 = Screen.PrimaryScreen.WorkingArea.Height - 60
            ClientSize = New Size(ClientSize.Width, Math.Min(희망창, 한도))
        Catch
        End Try
        ' Grid filling is done, so checkbox events from the user now repaint rows.
        _채우는중 = False
    End Sub

    ''' <summary>
    ''' Identity of a teacher in the sheet, the filters and the summary text: the trimmed Slot, or
    ''' the trimmed Name when Slot is blank. It may be "", and 조건모으기 skips such rows.
    ''' </summary>
    Private Shared Function 키(t As JeondamHoursCalc.TeacherAlloc) As String
        Dim s = If(t.Slot, "").Trim()
        Return If(s <> "", s, If(t.Name, "").Trim())
    End Function

    ''' <summary>
    ''' Deep copy of an allocation. Lists and nested dictionaries are rebuilt level by level, so
    ''' AI배정 can change the copy without touching _teachers. Null Subjects and Grades become empty
    ''' lists, and null maps stay null.
    ''' </summary>
    Private Shared Function 복제(t As JeondamHoursCalc.TeacherAlloc) As JeondamHoursCalc.TeacherAlloc
        Dim n As New JeondamHoursCalc.TeacherAlloc() With {
            .Slot = t.Slot,
            .Name = t.Name,
            .Target = t.Target,
            .Subjects = New List(Of String)(If(t.Subjects, New List(Of String))),
            .Grades = New List(Of Integer)(If(t.Grades, New List(Of Integer)))
        }
        If t.SubjectGrades IsNot Nothing Then
            n.SubjectGrades = New Dictionary(Of String, List(Of Integer))()
            For Each kv In t.SubjectGrades
                n.SubjectGrades(kv.Key) = New List(Of Integer)(If(kv.Value, New List(Of Integer)))
            Next
        End If
        If t.HoursMap IsNot Nothing Then
            n.HoursMap = New Dictionary(Of String, Dictionary(Of Integer, Integer))()
            For Each kv In t.HoursMap
                n.HoursMap(kv.Key) = New Dictionary(Of Integer, Integer)(kv.Value)
            Next
        End If
        If t.BanMap IsNot Nothing Then
            n.BanMap = New Dictionary(Of String, Dictionary(Of Integer, Dictionary(Of Integer, Integer)))()
            For Each kv In t.BanMap
                Dim inner As New Dictionary(Of Integer, Dictionary(Of Integer, Integer))()
                For Each k2 In kv.Value
                    inner(k2.Key) = New Dictionary(Of Integer, Integer)(k2.Value)
                Next
                n.BanMap(kv.Key) = inner
            Next
        End If
        ' RoomMap is not recreated. Its entries are written into whatever n.RoomMap the new
        ' TeacherAlloc already holds.
        If t.RoomMap IsNot Nothing Then
            For Each kv In t.RoomMap
                n.RoomMap(kv.Key) = kv.Value
            Next
        End If
        Return n
    End Function

    ''' <summary>
    ''' Builds the fixed layout: a two-row header where the first seven columns span both rows and
    ''' the six grade columns sit under one merged caption. The sheet is protected, so only columns
    ''' unlocked here can be edited. The result column stays hidden until 결과보여주기 shows it.
    ''' </summary>
    Private Sub 표만들기()
        Dim sv = fpPick.ActiveSheet
        sv.RowHeader.Visible = False
        sv.ColumnCount = COL_COUNT
        sv.RowCount = _teachers.Count
        sv.Protect = True
        sv.SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Cell
        sv.GrayAreaBackColor = Color.White

        sv.DefaultStyle.Font = New Font("맑은 고딕", 10.0!)
        sv.DefaultStyle.ForeColor = Color.FromArgb(40, 50, 64)
        sv.DefaultStyle.VerticalAlignment = CellVerticalAlignment.Center
        sv.DefaultStyle.HorizontalAlignment = CellHorizontalAlignment.Center
        fpPick.HorizontalScrollBarPolicy = ScrollBarPolicy.AsNeeded

        sv.ColumnHeader.RowCount = 2
        sv.ColumnHeader.Rows(0).Height = 26.0!
        sv.ColumnHeader.Rows(1).Height = 28.0!
        Dim 묶음 As String() = {"대상", "전담 아이디", "지금 배정", "지금 시간",
                                "배정 결과", "목표시간", "과목"}
        For j = 0 To 6
            sv.ColumnHeader.Cells(0, j).RowSpan = 2
            sv.ColumnHeader.Cells(0, j).Text = 묶음(j)
        Next
        sv.ColumnHeader.Cells(0, COL_G1).ColumnSpan = 6
        sv.ColumnHeader.Cells(0, COL_G1).Text = "다시 배정할 학년"
        For g = 1 To 6
            sv.ColumnHeader.Cells(1, COL_G1 + g - 1).Text = CStr(g) & ""
        Next
        sv.ColumnHeader.DefaultStyle.Font = New Font("맑은 고딕", 9.5!, FontStyle.Bold)
        sv.ColumnHeader.DefaultStyle.BackColor = Color.FromArgb(234, 241, 249)
        sv.ColumnHeader.DefaultStyle.ForeColor = Color.FromArgb(29, 78, 134)

        sv.Columns(COL_PICK).Width = 56.0
        sv.Columns(COL_ID).Width = 122.0
        sv.Columns(COL_NOW).Width = 344.0
        sv.Columns(COL_NOWTIME).Width = 78.0
        sv.Columns(COL_RESULT).Width = 340.0
        sv.Columns(COL_TGT).Width = 88.0
        sv.Columns(COL_SUBJ).Width = 178.0
        For g = 1 To 6
            sv.Columns(COL_G1 + g - 1).Width = 41.0
        Next

        Dim pickCheck As New CheckBoxCellType() With {.ThreeState = False}
        sv.Columns(COL_PICK).CellType = pickCheck
        sv.Columns(COL_PICK).Locked = False

        ' Target-hours choices are "(기본)" plus 10 to 25, which is 17 items and matches MaxDrop.
        ' "(기본)" does not parse as a number, so 조건모으기 sets no target for that row.
        Dim targetCombo As New ComboBoxCellType() With {.MaxDrop = 17}
        Dim items As New List(Of String)()
        items.Add("(기본)")
        For v = 10 To 25
            items.Add(v.ToString())
        Next
        targetCombo.Items = items.ToArray()
        sv.Columns(COL_TGT).CellType = targetCombo
        sv.Columns(COL_TGT).Locked = False
        For g = 1 To 6
            Dim chk As New CheckBoxCellType() With {.ThreeState = False}
            sv.Columns(COL_G1 + g - 1).CellType = chk
            sv.Columns(COL_G1 + g - 1).Locked = False
        Next

        sv.Columns(COL_ID).Locked = True
        sv.Columns(COL_NOW).Locked = True
        sv.Columns(COL_NOWTIME).Locked = True
        sv.Columns(COL_RESULT).Locked = True
        sv.Columns(COL_NOW).HorizontalAlignment = CellHorizontalAlignment.Left
        sv.Columns(COL_RESULT).HorizontalAlignment = CellHorizontalAlignment.Left
        sv.Columns(COL_ID).Font = New Font("맑은 고딕", 10.0!, FontStyle.Bold)
        sv.Columns(COL_RESULT).Visible = False

        For r = 0 To sv.RowCount - 1
            sv.Rows(r).Height = 34.0!
        Next
    End Sub

    ''' <summary>
    ''' Builds a one-line summary by grouping the grades found in GetHourTriples under each subject,
    ''' de-duplicated and sorted. For triples (영어,4),(영어,3),(과학,5) it gives "영어 3·4학년,  과학 5학년".
    ''' With no triples it returns "(배정 없음)".
    ''' </summary>
    Private Shared Function 요약글(t As JeondamHoursCalc.TeacherAlloc) As String
        Dim 학년들별 As New Dictionary(Of String, List(Of Integer))()
        For Each tr In t.GetHourTriples()
            If Not 학년들별.ContainsKey(tr.Item1) Then 학년들별(tr.Item1) = New List(Of Integer)()
            If Not 학년들별(tr.Item1).Contains(tr.Item2) Then 학년들별(tr.Item1).Add(tr.Item2)
        Next
        If 학년들별.Count = 0 Then Return "(배정 없음)"
        Dim 조각들 As New List(Of String)()
        For Each kv In 학년들별
            조각들.Add(kv.Key & " " & String.Join("·", kv.Value.OrderBy(Function(x) x)) & "학년")
        Next
        Return String.Join(",  ", 조각들)
    End Function

    ''' <summary>
    ''' Current subjects: HoursMap keys when that map has entries, otherwise the Subjects list.
    ''' Blanks and duplicates are dropped.
    ''' </summary>
    Private Shared Function 지금과목(t As JeondamHoursCalc.TeacherAlloc) As List(Of String)
        Dim 방 As New List(Of String)()
        If t.HoursMap IsNot Nothing AndAlso t.HoursMap.Count > 0 Then
            For Each k In t.HoursMap.Keys
                If Not String.IsNullOrWhiteSpace(k) AndAlso Not 방.Contains(k) Then 방.Add(k)
            Next
        ElseIf t.Subjects IsNot Nothing Then
            For Each s In t.Subjects
                If Not String.IsNullOrWhiteSpace(s) AndAlso Not 방.Contains(s) Then 방.Add(s)
            Next
        End If
        Return 방
    End Function

    ''' <summary>
    ''' Every row starts selected with a target of "20". The subject cell is switched to plain text,
    ''' so it shows the hint or a joined list instead of an editor.
    ''' </summary>
    Private Sub 현재배정채우기()
        Dim sv = fpPick.ActiveSheet
        For r = 0 To _teachers.Count - 1
            Dim t = _teachers(r)
            sv.Cells(r, COL_PICK).Value = True
            sv.Cells(r, COL_ID).Value = 키(t)
            sv.Cells(r, COL_NOW).Value = 요약글(t)
            Dim 주당 = JeondamHoursCalc.교사주당Alloc(t, _cm)
            sv.Cells(r, COL_NOWTIME).Value = CStr(주당) & "시간"
            sv.Cells(r, COL_TGT).Value = "20"
            Dim subs = 지금과목(t)
            sv.Cells(r, COL_SUBJ).CellType = New TextCellType()
            과목칸표시(sv, r, subs)
            ' A grade box is ticked when the teacher currently teaches that grade. A teacher with
            ' no grade 1 to 6 gets all six ticked, which 조건모으기 treats as no grade limit.
            Dim gset As New HashSet(Of Integer)()
            For Each tr In t.GetHourTriples()
                If tr.Item2 >= 1 AndAlso tr.Item2 <= 6 Then gset.Add(tr.Item2)
            Next
            For g = 1 To 6
                sv.Cells(r, COL_G1 + g - 1).Value = (gset.Count = 0 OrElse gset.Contains(g))
            Next
            줄상태그리기(r)
        Next
    End Sub

    ''' <summary>
    ''' Repaints one row from its pick checkbox. A missing or non-Boolean value counts as selected.
    ''' Deselected rows turn grey and lock their target and grade cells.
    ''' </summary>
    Private Sub 줄상태그리기(r As Integer)
        Dim sv = fpPick.ActiveSheet
        If r < 0 OrElse r >= sv.RowCount Then Return
        Dim 켜짐 As Boolean = True
        Dim v = sv.Cells(r, COL_PICK).Value
        If v IsNot Nothing AndAlso TypeOf v Is Boolean Then 켜짐 = CBool(v)
        Dim 배경 = If(Not 켜짐, Color.FromArgb(238, 240, 243),
                      If(r Mod 2 = 1, Color.FromArgb(245, 250, 255), Color.White))
        Dim 글색 = If(Not 켜짐, Color.FromArgb(152, 158, 166), Color.FromArgb(40, 50, 64))
        For c = 0 To COL_COUNT - 1
            sv.Cells(r, c).BackColor = 배경
            sv.Cells(r, c).ForeColor = 글색
        Next
        If 켜짐 Then sv.Cells(r, COL_RESULT).ForeColor = Color.FromArgb(29, 78, 134)
        sv.Cells(r, COL_TGT).Locked = Not 켜짐
        ' The subject cell stays locked in every state because it is edited only through the popup
        ' in fpPick_CellClick.
        sv.Cells(r, COL_SUBJ).Locked = True
        For g = 1 To 6
            sv.Cells(r, COL_G1 + g - 1).Locked = Not 켜짐
        Next
    End Sub

    ''' <summary>
    ''' Opens a small subject picker at the mouse for a selected row's subject cell. Clicks
    ''' elsewhere, clicks while folded and clicks on deselected rows are ignored.
    ''' </summary>
    Private Sub fpPick_CellClick(sender As Object, e As CellClickEventArgs) Handles fpPick.CellClick
        Try
            If e.Row < 0 OrElse e.Row >= _teachers.Count OrElse e.Column <> COL_SUBJ Then Return
            If _접힘 Then Return
            Dim sv = fpPick.ActiveSheet
            Dim v = sv.Cells(e.Row, COL_PICK).Value
            If v IsNot Nothing AndAlso TypeOf v Is Boolean AndAlso Not CBool(v) Then Return
            Dim cur = 과목파싱(If(sv.Cells(e.Row, COL_SUBJ).Value, "").ToString())

            Using f As New Form()
                Dim clb = New CheckedListBox() With {
                    .Dock = DockStyle.Fill,
                    .CheckOnClick = True,
                    .BorderStyle = BorderStyle.None,
                    .Font = New Font("맑은 고딕", 10.0!),
                    .IntegralHeight = False}
                For Each s In 과목풀
                    clb.Items.Add(s, cur.Contains(s))
                Next
                Dim bar As New Panel() With {.Dock = DockStyle.Bottom, .Height = 46,
                                             .BackColor = Color.FromArgb(246, 249, 252)}
                Dim ok As New Button() With {.Text = "확인", .Size = New Size(84, 30),
                                             .DialogResult = System.Windows.Forms.DialogResult.OK,
                                             .FlatStyle = FlatStyle.Flat,
                                             .BackColor = Color.FromArgb(29, 78, 134),
                                             .ForeColor = Color.White,
                                             .TextAlign = ContentAlignment.MiddleCenter,
                                             .Cursor = Cursors.Hand}
                ok.FlatAppearance.BorderSize = 0
                ' This button only unticks every item and does not close the popup. Confirming an
                ' empty list then restores the hint, which means no subject limit for that
                ' teacher.
                Dim none As New Button() With {.Text = "비움(AI)", .Size = New Size(84, 30),
                                               .FlatStyle = FlatStyle.Flat,
                                               .BackColor = Color.White,
                                               .ForeColor = Color.FromArgb(90, 90, 90),
                                               .TextAlign = ContentAlignment.MiddleCenter,
                                               .Cursor = Cursors.Hand}
                none.FlatAppearance.BorderSize = 1
                none.FlatAppearance.BorderColor = Color.FromArgb(206, 212, 220)
                AddHandler none.Click, Sub()
                                           For i = 0 To clb.Items.Count - 1
                                               clb.SetItemChecked(i, False)
                                           Next
                                       End Sub
                f.Text = "과목 고르기 — " + If(sv.Cells(e.Row, COL_ID).Value, "").ToString()
                f.FormBorderStyle = FormBorderStyle.FixedToolWindow
                f.StartPosition = FormStartPosition.Manual
                f.ShowInTaskbar = False
                f.Font = New Font("맑은 고딕", 9.5!)
                f.BackColor = Color.White
                ' With 9 subjects the height is 60 + 9*24 = 276, under the 420 cap.
                f.ClientSize = New Size(230, Math.Min(420, 60 + 과목풀.Length * 24))
                ok.Location = New Point(f.ClientSize.Width - 96, 8)
                none.Location = New Point(f.ClientSize.Width - 96 - 92, 8)
                bar.Controls.AddRange(New Control() {none, ok})
                f.Controls.Add(clb)
                f.Controls.Add(bar)
                f.AcceptButton = ok
                Dim spot = Cursor.Position
                Dim wa = Screen.FromPoint(spot).WorkingArea
                ' Places the popup just below the cursor, clamped 8 px inside the working area of
                ' the cursor's screen.
                f.Location = New Point(Math.Min(spot.X, wa.Right - f.Width - 8),
                                       Math.Min(spot.Y + 8, wa.Bottom - f.Height - 8))
                If f.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                    Dim 골라온 As New List(Of String)()
                    For Each item In clb.CheckedItems
                        골라온.Add(item.ToString())
                    Next
                    과목칸표시(sv, e.Row, 골라온)
                End If
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Repaints a row when its pick box is toggled. The guard skips programmatic updates made
    ''' during filling.
    ''' </summary>
    Private Sub fpPick_ButtonClicked(sender As Object, e As EditorNotifyEventArgs) Handles fpPick.ButtonClicked
        If _채우는중 Then Return
        If e.Column = COL_PICK Then 줄상태그리기(e.Row)
    End Sub

    ''' <summary>
    ''' Sets every row's pick box to match the master checkbox. The guard flag stops each change
    ''' from re-entering the row handler.
    ''' </summary>
    Private Sub chkAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkAll.CheckedChanged
        If _채우는중 Then Return
        Dim sv = fpPick.ActiveSheet
        _채우는중 = True
        For r = 0 To sv.RowCount - 1
            sv.Cells(r, COL_PICK).Value = chkAll.Checked
            줄상태그리기(r)
        Next
        _채우는중 = False
    End Sub

    ''' <summary>
    ''' "Start over": every row is selected, subject limits are cleared, the target returns to "20"
    ''' and all grade boxes are unticked. 조건모으기 then records targets only, and the typed request is
    ''' cleared.
    ''' </summary>
    Private Sub btnReset_Click(sender As Object, e As EventArgs) Handles btnReset.Click
        Try
            fpPick.StopCellEditing()
        Catch
        End Try
        Dim sv = fpPick.ActiveSheet
        _채우는중 = True
        chkAll.Checked = True
        For r = 0 To sv.RowCount - 1
            sv.Cells(r, COL_PICK).Value = True
            과목칸표시(sv, r, Nothing)
            sv.Cells(r, COL_TGT).Value = "20"
            sv.Cells(r, COL_NOW).Value = ""
            sv.Cells(r, COL_NOWTIME).Value = ""
            For g = 1 To 6
                sv.Cells(r, COL_G1 + g - 1).Value = False
            Next
            줄상태그리기(r)
        Next
        txtTalk.Text = ""
        _채우는중 = False
        lblHint.Text = "처음부터 — 조건 없이 전원을 새로 배정합니다. [배정]을 누르세요."
        lblHint.ForeColor = Color.FromArgb(176, 94, 12)
    End Sub

    ''' <summary>
    ''' Shows a subject list as comma-separated text, or the grey hint when the list is Nothing or
    ''' empty.
    ''' </summary>
    Private Sub 과목칸표시(s As SheetView, r As Integer, subs As List(Of String))
        If subs IsNot Nothing AndAlso subs.Count > 0 Then
            s.Cells(r, COL_SUBJ).Value = String.Join(",", subs)
            s.Cells(r, COL_SUBJ).ForeColor = Color.Empty
        Else
            s.Cells(r, COL_SUBJ).Value = SUBJ_HINT
            s.Cells(r, COL_SUBJ).ForeColor = Color.FromArgb(160, 168, 180)
        End If
    End Sub

    ''' <summary>
    ''' Splits a subject cell on comma, middle dot, ideographic comma, slash or space, then trims
    ''' and removes duplicates. "영어, 과학·영어" gives 영어 and 과학, and the hint text gives an empty list.
    ''' </summary>
    Private Shared Function 과목파싱(raw As String) As List(Of String)
        Dim 결과 As New List(Of String)()
        If If(raw, "").Trim() = SUBJ_HINT Then Return 결과
        For Each p In If(raw, "").Split(New Char() {","c, "·"c, "、"c, "/"c, " "c},
                                         StringSplitOptions.RemoveEmptyEntries)
            Dim x = p.Trim()
            If x <> "" AndAlso Not 결과.Contains(x) Then 결과.Add(x)
        Next
        Return 결과
    End Function

    ''' <summary>
    ''' Reads the sheet into the run filters. It returns False, after telling the user, when no row
    ''' is selected. Ending the edit first commits any value still being typed in a cell.
    ''' </summary>
    Private Function 조건모으기() As Boolean
        Try
            fpPick.StopCellEditing()
        Catch
        End Try
        Dim sv = fpPick.ActiveSheet
        Dim 대상 As New HashSet(Of String)()
        Dim 목표 As New Dictionary(Of String, Integer)()
        Dim 과목 As New Dictionary(Of String, List(Of String))()
        Dim 학년 As New Dictionary(Of String, List(Of Integer))()
        For r = 0 To Math.Min(sv.RowCount, _teachers.Count) - 1
            Dim 켜짐 As Object = sv.Cells(r, COL_PICK).Value
            If Not (켜짐 IsNot Nothing AndAlso TypeOf 켜짐 Is Boolean AndAlso CBool(켜짐)) Then Continue For
            Dim id = 키(_teachers(r))
            If id = "" Then Continue For
            대상.Add(id)
            Dim 시수 As Integer = 0
            ' Targets are clamped into 10 to 25, so 30 becomes 25. Zero, negative and non-numeric
            ' values set no target.
            If Integer.TryParse(If(sv.Cells(r, COL_TGT).Value, "").ToString().Trim(), 시수) AndAlso 시수 > 0 Then
                목표(id) = Math.Max(10, Math.Min(25, 시수))
            End If
            Dim subs = 과목파싱(If(sv.Cells(r, COL_SUBJ).Value, "").ToString())
            If subs.Count > 0 Then 과목(id) = subs
            Dim gs As New List(Of Integer)()
            For g = 1 To 6
                Dim [on] As Object = sv.Cells(r, COL_G1 + g - 1).Value
                If [on] IsNot Nothing AndAlso TypeOf [on] Is Boolean AndAlso CBool([on]) Then gs.Add(g)
            Next
            ' Only a partial grade choice (1 to 5 boxes) becomes a limit. None ticked or all six
            ' ticked leaves the teacher free on grades.
            If gs.Count >= 1 AndAlso gs.Count <= 5 Then 학년(id) = gs
        Next
        ' Returns before touching the stored filters, so the previous run's filters stay as they
        ' were.
        If 대상.Count = 0 Then
            EduMsg.Show(Me, "다시 배정할 교사를 한 명 이상 골라 주세요.", "자동 배정",
                     MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If
        _대상 = 대상
        _목표 = If(목표.Count > 0, 목표, Nothing)
        _과목 = If(과목.Count > 0, 과목, Nothing)
        _학년 = If(학년.Count > 0, 학년, Nothing)
        Return True
    End Function

    ''' <summary>
    ''' Builds the plain-text context sent with the typed request: class counts per grade (missing
    ''' grades as 0), the exact teacher keys, and each teacher's target and subject/grade/hours
    ''' triples. Any exception is written into the text instead of thrown.
    ''' </summary>
    Private Function 배정요약글() As String
        Dim 글 As New StringBuilder()
        Try
            글.Append("학급수: ")
            For g = 1 To 6
                글.Append(g & "학년=" & If(_cm.ContainsKey(g), _cm(g), 0) & "반 ")
            Next
            글.AppendLine()
            Dim 선생님이름들 As New List(Of String)()
            For Each t In _teachers
                선생님이름들.Add(키(t))
            Next
            글.AppendLine("교사 이름(반드시 이 표기 그대로): " & String.Join(", ", 선생님이름들))
            For Each t In _teachers
                글.Append(키(t) & " 목표=" & CStr(t.Target) & "시간 : ")
                Dim 조각들 As New List(Of String)()
                For Each tr In t.GetHourTriples()
                    조각들.Add(tr.Item1 & " " & CStr(tr.Item2) & "학년 " & CStr(tr.Item3) & "시간/반")
                Next
                글.AppendLine(If(조각들.Count > 0, String.Join(", ", 조각들), "(배정 없음)"))
            Next
        Catch ex As Exception
            글.AppendLine("(요약 실패: " & ex.Message & ")")
        End Try
        Return 글.ToString()
    End Function

    ''' <summary>
    ''' Sends the typed request to EduApiClient.AiTalk207 and reads result.kind from the JSON reply.
    ''' Item3 is True only when kind is "constraint" and the parsed constraint is not empty. Item2
    ''' then joins the "understood" strings, and otherwise it carries the message to show. It runs
    ''' on a worker thread, so it reads only _teachers and _cm and never touches controls.
    ''' </summary>
    Private Function 말조건서버(말 As String) As Tuple(Of JeondamHoursCalc.배정제약, String, Boolean)
        Dim 오류 As String = ""
        Dim js = EduApiClient.AiTalk207(ShareGuard.MyClassId(), 말, 배정요약글(), 오류)
        ' An empty reply means the call failed, and 오류 holds the reason.
        If String.IsNullOrEmpty(js) Then
            Return Tuple.Create(CType(Nothing, JeondamHoursCalc.배정제약),
                                "AI를 부르지 못했습니다: " & 오류, False)
        End If
        Try
            Using doc As JsonDocument = JsonDocument.Parse(js)
                Dim r = doc.RootElement.GetProperty("result")
                Dim 종류 As JsonElement
                Dim 분류 As String = ""
                If r.TryGetProperty("kind", 종류) Then 분류 = If(종류.GetString(), "")
                Select Case 분류
                    Case "constraint"
                        Dim 제 = JeondamHoursCalc.배정제약.FromJson(r)
                        If 제.비었나 Then
                            Return Tuple.Create(CType(Nothing, JeondamHoursCalc.배정제약),
                                                "말에서 옮길 조건을 찾지 못했습니다 — 그냥 배정하려면 칸을 비워 주세요.", False)
                        End If
                        Dim 알아들은 As New List(Of String)()
                        If r.TryGetProperty("understood", 종류) AndAlso 종류.ValueKind = JsonValueKind.Array Then
                            For Each e In 종류.EnumerateArray()
                                알아들은.Add(If(e.GetString(), ""))
                            Next
                        End If
                        Return Tuple.Create(제, String.Join(" · ", 알아들은), True)
                    Case "ask"
                        Dim t As String = "무슨 말씀인지 못 알아들었습니다."
                        If r.TryGetProperty("ask", 종류) Then t = If(종류.GetString(), t)
                        Return Tuple.Create(CType(Nothing, JeondamHoursCalc.배정제약), t, False)
                    Case "explain"
                        Dim t As String = ""
                        If r.TryGetProperty("answer", 종류) Then t = If(종류.GetString(), "")
                        Return Tuple.Create(CType(Nothing, JeondamHoursCalc.배정제약), t, False)
                    ' Any other kind, including a missing one, is answered with a message to edit
                    ' the cells directly.
                    Case Else
                        Return Tuple.Create(CType(Nothing, JeondamHoursCalc.배정제약),
                                            "칸 하나하나 고치는 지시는 표에서 직접 고쳐 주세요 — 여기서는 조건만 받습니다.", False)
                End Select
            End Using
        Catch ex As Exception
            Return Tuple.Create(CType(Nothing, JeondamHoursCalc.배정제약),
                                "AI 답을 읽지 못했습니다: " & ex.Message, False)
        End Try
    End Function

    ''' <summary>
    ''' Disables the action buttons during a run. btnEditCond is not listed here.
    ''' </summary>
    Private Sub 단추잠금(잠금 As Boolean)
        btnAssign.Enabled = Not 잠금
        btnApply.Enabled = Not 잠금
        btnRetry.Enabled = Not 잠금
        btnReset.Enabled = Not 잠금
        btnClose.Enabled = Not 잠금
        chkAll.Enabled = Not 잠금
    End Sub

    ''' <summary>
    ''' Shows the result column the first time and widens the form by that column's width plus 6,
    ''' keeping it centred. For a 1000 px form and a 340 px column the form becomes 1346 px and
    ''' shifts 173 px left, capped by the working area.
    ''' </summary>
    Private Sub 결과보여주기()
        Dim sv = fpPick.ActiveSheet
        If _결과 Is Nothing Then Return

        If Not sv.Columns(COL_RESULT).Visible Then
            sv.Columns(COL_RESULT).Visible = True
            Try
                Dim より幅 As Integer = CInt(sv.Columns(COL_RESULT).Width) + 6
                Dim wa = Screen.FromControl(Me).WorkingArea
                Dim 넓힌폭 As Integer = Math.Min(Width + より幅, wa.Width - 20)
                Left = Math.Max(wa.Left + 10, Left - (넓힌폭 - Width) \ 2)
                Width = 넓힌폭
            Catch
            End Try
        End If

        ' Rows that were not selected are marked as unchanged instead of summarised.
        For r = 0 To Math.Min(sv.RowCount, _결과.Count) - 1
            Dim 켜짐 As Boolean = True
            Dim v = sv.Cells(r, COL_PICK).Value
            If v IsNot Nothing AndAlso TypeOf v Is Boolean Then 켜짐 = CBool(v)
            If Not 켜짐 Then
                sv.Cells(r, COL_RESULT).Value = "— 그대로 둡니다"
                Continue For
            End If
            Dim t = _결과(r)
            sv.Cells(r, COL_RESULT).Value = 요약글(t) + "  → " +
                CStr(JeondamHoursCalc.교사주당Alloc(t, _cm)) + "시간"
        Next
    End Sub

    ''' <summary>
    ''' Shrinks the form to just the bottom bar, 780 px wide, for judging the preview drawn on the
    ''' main sheet. It saves the full bounds first and centres the bar over the owner, or over the
    ''' screen when there is no owner.
    ''' </summary>
    Private Sub 접기()
        If _접힘 Then Return
        _접힘 = True
        _펼친바운즈 = Bounds
        headerPanel.Visible = False
        fpPick.Visible = False
        pnlTalk.Visible = False
        chkAll.Visible = False
        btnReset.Visible = False
        btnAssign.Visible = False
        btnEditCond.Visible = True
        btnClose.Text = "취소"
        Text = "자동 배정 — 확인"
        ClientSize = New Size(780, bottomPanel.Height)
        바닥배치(True)
        Try
            Dim dad = Owner
            If dad IsNot Nothing Then
                Location = New Point(dad.Left + (dad.Width - Width) \ 2,
                                     dad.Top + (dad.Height - Height) \ 2)
            Else
                Dim wa = Screen.FromControl(Me).WorkingArea
                Location = New Point(wa.Left + (wa.Width - Width) \ 2,
                                     wa.Top + (wa.Height - Height) \ 2)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Undoes 접기 and switches back to condition editing, hiding Apply and Retry so a new run must
    ''' start from [배정].
    ''' </summary>
    Private Sub btnEditCond_Click(sender As Object, e As EventArgs) Handles btnEditCond.Click
        If Not _접힘 Then Return
        _접힘 = False
        headerPanel.Visible = True
        fpPick.Visible = True
        pnlTalk.Visible = True
        chkAll.Visible = True
        btnReset.Visible = True
        btnEditCond.Visible = False
        btnApply.Visible = False
        btnRetry.Visible = False
        btnAssign.Visible = True
        lblHint.Text = "조건을 고친 뒤 [배정]을 눌러 주세요."
        lblHint.ForeColor = Color.FromArgb(110, 120, 132)
        Text = "자동 배정"
        If _펼친바운즈 <> Rectangle.Empty Then Bounds = _펼친바운즈
        바닥배치(False)
    End Sub

    ''' <summary>
    ''' Places the hint and buttons from the right edge of the bottom panel. If the panel is 780 px
    ''' wide, folded mode puts btnClose at x = 674. In the full layout btnApply and btnAssign share
    ''' one rectangle, and only one of them is visible at a time.
    ''' </summary>
    Private Sub 바닥배치(ByVal 접힘 As Boolean)
        Dim w As Integer = bottomPanel.ClientSize.Width
        If 접힘 Then
            lblHint.Location = New Point(16, 22)
            btnEditCond.SetBounds(w - 452, 11, 118, 40)
            btnRetry.SetBounds(w - 326, 11, 104, 40)
            btnApply.SetBounds(w - 214, 11, 100, 40)
            btnClose.SetBounds(w - 106, 11, 92, 40)
        Else
            lblHint.Location = New Point(310, 22)
            btnRetry.SetBounds(w - 420, 11, 134, 40)
            btnApply.SetBounds(w - 274, 11, 150, 40)
            btnAssign.SetBounds(w - 274, 11, 150, 40)
            btnClose.SetBounds(w - 112, 11, 90, 40)
        End If
    End Sub

    ''' <summary>
    ''' Clearing the preview flag together with OK keeps FormClosing from undoing the preview that
    ''' is being applied.
    ''' </summary>
    Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        If _결과 Is Nothing Then Return
        _미리보기중 = False
        DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    ''' <summary>
    ''' Handles both [배정] and [다시 배정]. Each click reads the conditions again and runs a new random
    ''' assignment on fresh clones of _teachers.
    ''' </summary>
    Private Async Sub btnAssign_Click(sender As Object, e As EventArgs) Handles btnAssign.Click, btnRetry.Click

        If _돌리는중 Then Return
        If Not 조건모으기() Then Return
        Dim sv = fpPick.ActiveSheet
        _돌리는중 = True
        단추잠금(True)
        prgRun.Visible = True
        Cursor = Cursors.WaitCursor
        Try
            Dim 입력말 As String = If(txtTalk.Text, "").Trim()
            Dim 말조건 As JeondamHoursCalc.배정제약 = Nothing
            Dim 알아들은 As String = ""
            If 입력말 <> "" Then
                lblHint.Text = "🤖 말로 조건을 읽는 중…"
                lblHint.ForeColor = Color.FromArgb(110, 120, 132)
                Dim 해석 As Tuple(Of JeondamHoursCalc.배정제약, String, Boolean) = Nothing
                ' The server call runs off the UI thread. When it fails or only asks or explains,
                ' its message is shown and no assignment runs.
                Await Task.Run(Sub() 해석 = 말조건서버(입력말))
                If Not 해석.Item3 Then
                    lblHint.Text = If(해석.Item2, "").Trim()
                    lblHint.ForeColor = Color.FromArgb(176, 94, 12)
                    Return
                End If
                말조건 = 해석.Item1
                알아들은 = If(해석.Item2, "").Trim()
            End If

            lblHint.Text = "⏳ 배정 중…"
            lblHint.ForeColor = Color.FromArgb(110, 120, 132)
            _runCount += 1
            ' The seed changes between clicks even within one clock tick because _runCount grows.
            ' The And mask keeps it non-negative, so TickCount 1000 on the 2nd run gives 1000 +
            ' 2*104729 = 210458.
            Dim seed As Integer = (Environment.TickCount + _runCount * 104729) And Integer.MaxValue
            Dim 새교사들 As List(Of JeondamHoursCalc.TeacherAlloc) =
                _teachers.Select(Function(t) 복제(t)).ToList()
            ' Filters are copied into locals before the background task so that the task works on
            ' the values captured for this run.
            Dim 대상 = _대상
            Dim 목표 = _목표
            Dim 과목 = _과목
            Dim 학년 = _학년
            Await Task.Run(Sub()
                               JeondamHoursCalc.AI배정(새교사들, _cm,
                                                       New Integer() {1, 2, 3, 4, 5, 6},
                                                       seed, True, 말조건, 대상, 목표, 과목, 학년)
                           End Sub)
            ' The score is stored alongside the result and reported as 결과편차.
            _결과 = 새교사들
            _편차 = JeondamHoursCalc.담임실수업편차(새교사들, _cm)
            btnAssign.Visible = False
            btnApply.Visible = True
            btnRetry.Visible = True
            ' With a preview callback the candidate is drawn on the main sheet and the form folds.
            ' Otherwise the result is listed in the form's own result column.
            If 본표미리그리기 IsNot Nothing Then
                본표미리그리기.Invoke(새교사들)
                _미리보기중 = True
                접기()
                lblHint.Text = "본표에 새 안을 펼쳤습니다 — 편차 " & _편차.ToString("0.0") &
                    If(알아들은 <> "", " · 말 조건 반영", "")
            Else
                결과보여주기()
                lblHint.Text = "담임 실수업 편차 " & _편차.ToString("0.0") &
                    " — 마음에 들면 [적용], 다른 안은 [다시 배정]을 눌러 주세요." &
                    If(알아들은 <> "", "  (말 조건: " & 알아들은 & ")", "")
            End If
            lblHint.ForeColor = Color.FromArgb(29, 78, 134)
        Catch ex As Exception
            lblHint.Text = "배정 중 오류가 났습니다: " & ex.Message
            lblHint.ForeColor = Color.FromArgb(192, 57, 43)
        Finally
            _돌리는중 = False
            단추잠금(False)
            prgRun.Visible = False
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Blocks user closing while a run is in progress. On any close other than OK it asks the owner
    ''' to restore the main sheet if a preview was drawn. Errors from that callback are ignored so
    ''' the form can still close.
    ''' </summary>
    Private Sub JeondamAIPickForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If _돌리는중 AndAlso e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Return
        End If
        If DialogResult <> System.Windows.Forms.DialogResult.OK AndAlso _미리보기중 Then
            Try
                If 본표복원 IsNot Nothing Then 본표복원.Invoke()
            Catch
            End Try
            _미리보기중 = False
        End If
    End Sub
End Class
End Namespace
