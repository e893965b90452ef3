' This form builds table fragments from the app's data and places them into the document open in
' the word processor. It can insert at the cursor, auto-place next to recognised headings, or
' refresh tables it placed earlier. Fragments come from FormSlotFiller and are written to .hwpx
' files under Temp, then handed to HwpInsert, which drives the running editor. Inserted tables get
' a field name of the form EASYEDU_slot_hak-ban, which is what later refreshes and the background
' diagnosis look for. A separate dialog uploads the saved document to a per-school server folder
' and downloads it again. The _done set and the lstItems, clbAuto and lblDoc controls are shared
' across all of these paths.
Imports System.IO
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Modules.Output
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class HwpAssembleForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Default hak passed to the fragment builder and written into field names whenever a caller
    ''' passes zero or less.
    ''' </summary>
    Private ReadOnly _hak As Integer
    ''' <summary>
    ''' Default ban, used the same way as _hak.
    ''' </summary>
    Private ReadOnly _ban As Integer
    ''' <summary>
    ''' Term string passed to every builder and value lookup; the constructor replaces Nothing with
    ''' "1학기".
    ''' </summary>
    Private ReadOnly _hakki As String
    ''' <summary>
    ''' Slot names (the val column, not the display text) placed during this window's lifetime;
    ''' 목록채우기 marks matching rows with ✓. It is never cleared, so marks persist across refreshes and
    ''' list toggles.
    ''' </summary>
    Private ReadOnly _done As New HashSet(Of String)

    '[str]=화면에 보이는 이름, [val]=슬롯 이름
    '학급교육과정에 자주 들어가는 것들 — 조각 생성기가 다루는 종류.
    Private ReadOnly 학급목록() As (str As String, val As String) = {
        ("기본시간표", "기본시간표"),
        ("연간시간표", "연간시간표"),
        ("학년행사", "학년행사"),
        ("학사일정", "학사일정"),
        ("진도 요약", "진도요약")}
    '학교교육과정문서에 들어가는 것들.
    Private ReadOnly 학교목록() As (str As String, val As String) = {
        ("학사일정", "학사일정"),
        ("학교행사", "학교행사"),
        ("연간시간표", "연간시간표")}

    ''' <summary>
    ''' The constructor only stores its arguments; the document check and list filling wait for Load
    ''' so that the controls exist.
    ''' </summary>
    Public Sub New(hak As Integer, ban As Integer, hakki As String)
        InitializeComponent()
        _hak = hak
        _ban = ban
        _hakki = If(hakki, "1학기")
    End Sub

    ''' <summary>
    ''' The list is filled before 대상확인 so that the label and button state reflect the current
    ''' document when the window first appears.
    ''' </summary>
    Private Sub HwpAssembleForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        목록채우기()
        대상확인()
    End Sub

    '목록 채우기 — 학급/학교교육과정 토글에 따라, 이 창에서 넣은 것(_done)은 ✓ 표식.
    Private Sub 목록채우기()
        ' The whole list is rebuilt each time, so the row order always equals the source array's
        ' order; OnInsert relies on that when it indexes the array by SelectedIndex.
        lstItems.Items.Clear()
        Dim 자료 = If(rdoSchool.Checked, 학교목록, 학급목록)
        For Each t In 자료
            ' Unmarked rows get three spaces so their names line up with the "✓ " rows.
            lstItems.Items.Add((If(_done.Contains(t.val), "✓ ", "   ")) & t.str)
        Next
        ' Selecting row 0 resets any previous selection, which is why OnInsert restores its own
        ' index afterwards.
        If lstItems.Items.Count > 0 Then lstItems.SelectedIndex = 0
    End Sub

    '한글 연결 + 열린 문서 이름 + 내용 확인 — 단추 사용 가능 여부와 라벨 갱신.
    Private Sub 대상확인()
        ' With no running editor, the insert button is disabled and the method stops before the
        ' diagnosis starts.
        Dim hwp = HwpInsert.열린한글잡기()
        If hwp Is Nothing Then
            lblDoc.Text = "한글에서 문서를 먼저 열어 주세요"
            btnInsert.Enabled = False
            Return
        End If
        Dim 경로 = HwpInsert.열린문서이름(hwp)
        ' An empty path is treated as an unsaved new document; otherwise only the file name is
        ' shown.
        Dim 문구 = "대상: " & If(경로 = "", "(제목 없는 새 문서)", Path.GetFileName(경로))
        lblDoc.Text = 문구
        btnInsert.Enabled = True
        문서진단(문구)
    End Sub

    '열린 문서 진단 — 안에 우리가 넣은 표(이름표)가 몇 개 있는지.
    Private Sub 문서진단(머리 As String)
        ' Field listing runs on a background thread so the form is not blocked while the helper
        ' reads the document. Any exception from the listing ends the thread silently and leaves
        ' the label unchanged.
        Dim 일꾼 As New System.Threading.Thread(New System.Threading.ThreadStart(
            Sub()
                Dim 수 As Integer = 0
                Try : 수 = HwpInsert.필드나열_PS헬퍼().Count : Catch : Return : End Try
                Try
                    ' The thread waits up to 50 × 100 ms = 5 s for the window handle, since
                    ' BeginInvoke needs one; when called from Load the handle may not exist yet.
                    For i As Integer = 1 To 50
                        If Me.IsHandleCreated Then Exit For
                        System.Threading.Thread.Sleep(100)
                    Next
                    If Not Me.IsHandleCreated OrElse Me.IsDisposed Then Return
                    Me.BeginInvoke(New VoidAction(
                        Sub()
                            ' The label is only extended if it still starts with the header this
                            ' thread was given. If another 대상확인 or an action has since rewritten
                            ' it, the late result is dropped rather than overwriting newer text.
                            If lblDoc.Text.StartsWith(머리) Then
                                lblDoc.Text = 머리 & vbCrLf &
                                     If(수 > 0, "우리 표 " & 수 & "개 → [자료 새로 고침]으로 데이터만 갱신", "우리 표 없음 → [자리 자동 찾기]로 넣으세요")
                            End If
                        End Sub))
                Catch
                End Try
            End Sub))
        일꾼.IsBackground = True
        일꾼.Start()
    End Sub

    ''' <summary>
    ''' CheckedChanged fires on both radio buttons when the choice flips; testing Checked rebuilds
    ''' the list only once, on the newly checked one.
    ''' </summary>
    Private Sub OnKindChanged(sender As Object, e As EventArgs) Handles rdoClass.CheckedChanged, rdoSchool.CheckedChanged
        If DirectCast(sender, RadioButton).Checked Then 목록채우기()
    End Sub

    Private Sub OnRefresh(sender As Object, e As EventArgs) Handles btnRefresh.Click
        대상확인()
    End Sub

    Private Sub OnClose(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    '커서 자리에 넣기 — 선택한 표를 한글의 현재 커서 위치에 삽입.
    Private Sub OnInsert(sender As Object, e As EventArgs) Handles btnInsert.Click
        Dim sel = lstItems.SelectedIndex
        If sel < 0 Then Return
        ' The choice is taken from the same array 목록채우기 used, so index sel matches the displayed
        ' row.
        Dim 항목 = If(rdoSchool.Checked, 학교목록, 학급목록)(sel)
        Dim hwp = HwpInsert.열린한글잡기()
        If hwp Is Nothing Then
            대상확인()
            EduMsg.Show(Me, "한글에서 문서를 먼저 열어 주세요.", Me.Text)
            Return
        End If
        Dim 경로 = HwpInsert.열린문서이름(hwp)
        Dim 대상 = If(경로 = "", "(제목 없는 새 문서)", Path.GetFileName(경로))
        ' The name shown in the confirmation is fetched again here because the open document may
        ' have changed since the label was set.
        If EduMsg.Show(Me, "「" & 대상 & "」의 커서 자리에 [" & 항목.str & "] 표를 넣습니다." & vbCrLf &
                     "계속할까요?", Me.Text, MessageBoxButtons.YesNo) <> DialogResult.Yes Then Return

        ' The button is disabled and the wait cursor set until Finally, so a second click cannot
        ' start another insertion while this one runs.
        btnInsert.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim 조각 As String = 조각만들기(항목.val)
            ' 조각만들기 returns an empty string for every failure, including a thrown exception, so
            ' this one check covers build and write errors alike.
            If 조각 = "" Then
                EduMsg.Show(Me, "[" & 항목.str & "] 표를 만들지 못했습니다(자료가 없을 수 있습니다).", Me.Text)
                Return
            End If
            If HwpInsert.조각넣기(hwp, 조각) Then
                ' Only the slot value is recorded, so the ✓ appears on that slot regardless of
                ' which list is showing.
                _done.Add(항목.val)
                목록채우기()
                ' This restores the row the user picked, because refilling moved the selection to
                ' 0.
                lstItems.SelectedIndex = sel
                lblDoc.Text = "「" & 대상 & "」에 [" & 항목.str & "]을(를) 넣었습니다 — 저장은 한글에서 해 주세요"
            Else
                EduMsg.Show(Me, "넣지 못했습니다. 한글 창이 닫혔거나 커서를 놓을 수 없는 자리입니다.", Me.Text)
                대상확인()
            End If
        Finally
            Me.Cursor = Cursors.Default
            btnInsert.Enabled = True
        End Try
    End Sub

    '슬롯 한 칸의 한글 조각(.hwpx 경로) 만들기 — 조각 생성기로. 실패하면 "".
    Private Function 조각만들기(슬롯 As String, Optional hak As Integer = 0, Optional ban As Integer = 0) As String
        Try
            ' Zero or less means "use the form's own values". Explicit values come from
            ' OnRefreshData, which reads them back out of field names.
            If hak <= 0 Then hak = _hak
            If ban <= 0 Then ban = _ban
            ' This is a one-block request naming only the slot. For 슬롯 = "학사일정" the block is
            ' {"종류":"슬롯","슬롯":"학사일정"}.
            Dim json = "{""이름"":""조각"",""갈래"":""학사"",""블록들"":[{""종류"":""슬롯"",""슬롯"":""" & 슬롯 & """}]}"
            Dim doc = FormSlotFiller.Build(json, hak, ban, _hakki)
            If doc Is Nothing OrElse doc.블록들.Count = 0 Then Return ""
            Dim 표1 = doc.블록들.OfType(Of Hwpx표)().FirstOrDefault()
            If 표1 IsNot Nothing Then
                표1.필드이름 = "EASYEDU_" & 슬롯 & "_" & CStr(hak) & "-" & CStr(ban)
            End If
            Dim 경로 = Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp",
                                  "조각_" & 슬롯 & "_" & DateTime.Now.ToString("HHmmss") & ".hwpx")
            ' The path returned by HwpxWriter.Write is what HwpInsert receives. Any exception in
            ' building or writing falls through to the Catch and becomes "".
            Return HwpxWriter.Write(doc, 경로)
        Catch
            Return ""
        End Try
    End Function

    '━━━━━━━ 자동 찾기 — 문서를 읽고, 넣을 곳을 제안하고, 체크하면 한꺼번에 ━━━━━━━
    '제안 줄들: (후보, 동작). _자동줄들은 clbAuto 항목과 같은 순서.
    Private _자동줄들 As List(Of Tuple(Of HwpDocMap.후보, String)) = Nothing

    Private Sub OnAuto(sender As Object, e As EventArgs) Handles btnAuto.Click
        Dim hwp = HwpInsert.열린한글잡기()
        If hwp Is Nothing Then
            대상확인() : EduMsg.Show(Me, "한글에서 문서를 먼저 열어 주세요.", Me.Text) : Return
        End If
        btnAuto.Enabled = False : Me.Cursor = Cursors.WaitCursor
        Dim 후보들 As List(Of HwpDocMap.후보)
        ' Finally restores the cursor and button even if analysis throws; the exception itself
        ' still propagates to the caller.
        Try : 후보들 = HwpDocMap.문서분석() : Finally : Me.Cursor = Cursors.Default : btnAuto.Enabled = True : End Try
        ' Nothing means the document could not be read, and HwpDocMap.LastError holds the reason.
        ' An empty list means the document was read but no known heading was found.
        If 후보들 Is Nothing Then
            EduMsg.Show(Me, "문서를 읽지 못했습니다: " & HwpDocMap.LastError, Me.Text) : Return
        End If
        If 후보들.Count = 0 Then
            EduMsg.Show(Me, "이 문서에서 아는 제목(기본시간표·학사일정 등)을 못 찾았습니다." & vbCrLf &
                            "커서를 놓고 [커서 자리에 넣기]로 넣어 주세요.", Me.Text) : Return
        End If

        _자동줄들 = New List(Of Tuple(Of HwpDocMap.후보, String))
        clbAuto.Items.Clear()
        ' Each candidate produces one to three checklist rows. Rows are appended to _자동줄들 and
        ' clbAuto in lockstep, so index i in one is index i in the other.
        For Each b In 후보들
            ' A heading without a table gets a single "넣기" row, checked by default.
            If Not b.표있음 Then                                          '표 없는 제목 — 새로 넣기(기본 체크)
                _자동줄들.Add(Tuple.Create(b, "넣기"))
                clbAuto.Items.Add("「" & b.제목 & "」 → [" & b.슬롯이름 & "] 넣기", True)
            Else
                ' Only these four slots get the "채우기" row, the one that writes values into the
                ' existing table's cells; 채움지도 below handles exactly these slots.
                If b.슬롯 = "기본시간표" OrElse b.슬롯 = "학사일정" OrElse b.슬롯 = "학년행사" OrElse b.슬롯 = "학교행사" Then
                    _자동줄들.Add(Tuple.Create(b, "채우기"))                    '표・칸지도 되는 것 — 옛 표에 채우기(모양 유지, 기본 체크 끔)
                    clbAuto.Items.Add("「" & b.제목 & "」 ⚠ 표 있음 — 옛 표에 채우기 (모양 유지)", False)
                End If
                ' Every heading that already has a table gets a "바꾸기" row, unchecked, so nothing
                ' is replaced unless the user opts in.
                _자동줄들.Add(Tuple.Create(b, "바꾸기"))                         '표 교체(모양 교체) — 기본 체크 끔
                clbAuto.Items.Add("「" & b.제목 & "」 ⚠ 표 있음 — 우리 표로 바꾸기 (모양 교체)", False)
            End If
        Next
        lstItems.Visible = False : pnlAuto.Visible = True : pnlAuto.BringToFront()
        ' The count shown is candidate headings, not checklist rows; one heading can contribute
        ' two rows.
        lblDoc.Text = "넣을 곳 " & 후보들.Count & "군데를 찾았습니다 — 체크를 확인하세요"
    End Sub

    Private Sub OnAutoCancel(sender As Object, e As EventArgs) Handles btnAutoCancel.Click
        pnlAuto.Visible = False
        lstItems.Visible = True
        대상확인()
    End Sub

    Private Sub OnAutoInsert(sender As Object, e As EventArgs) Handles btnAutoInsert.Click
        If _자동줄들 Is Nothing Then Return
        '체크된 줄만 뽑고(항목 순서 = 문서 출현 순서), 칸지도 줄이 들어 있는 제목은 바꾸기를 뺀다
        Dim pick As New List(Of Tuple(Of HwpDocMap.후보, String))
        For i As Integer = 0 To clbAuto.Items.Count - 1
            ' The index guard keeps a checked row that has no matching entry in _자동줄들 from
            ' throwing.
            If clbAuto.GetItemChecked(i) AndAlso i < _자동줄들.Count Then pick.Add(_자동줄들(i))
        Next
        Dim 칸줄있음 As HashSet(Of String) =
            New HashSet(Of String)(pick.Where(Function(t) t.Item2 = "채우기").Select(Function(t) t.Item1.제목))
        ' Where a heading has both "채우기" and "바꾸기" checked, the replacement is dropped and only
        ' the fill runs. For example, with 학사일정 checked for both, pick shrinks from 2 rows to 1.
        pick = pick.Where(Function(t) t.Item2 <> "바꾸기" OrElse Not 칸줄있음.Contains(t.Item1.제목)).ToList()
        If pick.Count = 0 Then EduMsg.Show(Me, "체크한 곳이 없습니다.", Me.Text) : Return

        Dim hwp = HwpInsert.열린한글잡기()
        If hwp Is Nothing Then
            대상확인() : EduMsg.Show(Me, "한글 창이 닫혔습니다. 문서를 다시 열어 주세요.", Me.Text) : Return
        End If
        Dim 경로 = HwpInsert.열린문서이름(hwp)
        Dim 대상 = If(경로 = "", "(제목 없는 새 문서)", Path.GetFileName(경로))
        If EduMsg.Show(Me, "「" & 대상 & "」의 " & pick.Count & "군데를 손봅니다." & vbCrLf &
                     String.Join(vbCrLf, pick.Select(Function(t) " · 「" & t.Item1.제목 & "」 " &
                         If(t.Item2 = "채우기", "옛 표 칸에 [" & t.Item1.슬롯이름 & "] 자료 채움(모양 유지)",
                         If(t.Item2 = "바꾸기", "옛 표를 [" & t.Item1.슬롯이름 & "]로 바꿈",
                         "아래에 [" & t.Item1.슬롯이름 & "] 넣음"))).ToArray()) &
                     vbCrLf & "계속할까요?",
                        Me.Text, MessageBoxButtons.YesNo) <> DialogResult.Yes Then Return

        btnAutoInsert.Enabled = False : Me.Cursor = Cursors.WaitCursor
        ' 잘됨 counts successes and 못된 collects one reason per failed row; both are reported after
        ' the loop.
        Dim 잘됨 As Integer = 0, 못된 As New List(Of String)
        Try
            Dim 문서xml As String = Nothing
            For Each 줄 In pick
                Dim b = 줄.Item1
                If 줄.Item2 = "채우기" Then                                 '옛 표 칸에 자료 채우기(모양 유지)
                    ' The document structure XML is fetched at most once per run and reused for
                    ' every "채우기" row. If the helper fails or the file is missing it becomes "",
                    ' and each fill row then gets a Nothing table.
                    If 문서xml Is Nothing Then
                        Dim 지도경로 = Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp", "hwpmap_doc.xml")
                        문서xml = If(HwpInsert.문서구조_PS헬퍼(지도경로) AndAlso File.Exists(지도경로), File.ReadAllText(지도경로), "")
                    End If
                    Dim 표 = If(문서xml = "", Nothing, HwpDocMap.표추출(문서xml, b.제목))
                    ' A Nothing map, from an unreadable table or an unsupported slot, is recorded
                    ' as a failure without touching the document.
                    Dim 칸지도 = 채움지도(b.슬롯, 표)
                    If 칸지도 Is Nothing Then
                        못된.Add(b.슬롯이름 & "(표를 못 읽음 — 병합이 많으면 바꾸기를 쓰세요)")
                    ElseIf HwpInsert.표채우기_PS헬퍼(b.제목, 칸지도.Select(Function(m) Tuple.Create(m.순번, m.값)).ToList()) Then
                        잘됨 += 1 : _done.Add(b.슬롯)
                    Else
                        못된.Add(b.슬롯이름 & "(칸을 못 채움)")
                    End If
                Else                                                       '넣기・바꾸기는 정공법
                    ' Both insert and replace rebuild the fragment from the slot using the form's
                    ' _hak and _ban; only the helper called differs.
                    Dim 조각 = 조각만들기(b.슬롯)
                    If 조각 = "" Then 못된.Add(b.슬롯이름 & "(자료 없음)") : Continue For
                    Dim ok = If(줄.Item2 = "바꾸기",
                                HwpInsert.찾아바꾸기_PS헬퍼(b.제목, 조각),
                                HwpInsert.찾아넣기_PS헬퍼(b.제목, 조각))
                    ' On success the slot is added to _done so the list shows ✓ after the panel
                    ' closes.
                    If ok Then 잘됨 += 1 : _done.Add(b.슬롯) Else 못된.Add(b.슬롯이름 & If(줄.Item2 = "바꾸기", "(옛 표를 못 바꿈)", "(못 넣음)"))
                End If
            Next
        Finally : Me.Cursor = Cursors.Default : btnAutoInsert.Enabled = True : End Try
        목록채우기() : pnlAuto.Visible = False : lstItems.Visible = True
        ' The label shows successes over the number of rows attempted, after the 채우기/바꾸기
        ' deduplication.
        lblDoc.Text = "「" & 대상 & "」 " & 잘됨 & "/" & pick.Count & "군데에 넣었습니다 — 저장은 한글에서"
        If 못된.Count > 0 Then
            EduMsg.Show(Me, "이것들은 못 넣었습니다 — 커서 방식으로 넣어 주세요." & vbCrLf &
                        String.Join(vbCrLf, 못된.Select(Function(s) " · " & s).ToArray()), Me.Text)
        End If
    End Sub

    '칸지도 만들기 — 이 슬롯의 표에 넣을 값을 문서의 칸으로. 품목은 글 그대로 대고, 그 아래 칸엔 내용 지도를 정한다.
    Private Function 채움지도(슬롯 As String, 표 As HwpDocMap.표정보) As List(Of HwpDocMap.칸지도항목)
        ' Returning Nothing tells OnAutoInsert to record a failure for this row.
        If 표 Is Nothing Then Return Nothing
        Dim 값 As Dictionary(Of String, String) = Nothing
        Dim 칸지도 As List(Of HwpDocMap.칸지도항목) = Nothing
        Select Case 슬롯
            Case "기본시간표"
                ' 자리 is keyed by weekday character plus period, for example "월1".
                Dim 자리 = HwpDocMap.기본시간표값(_hak, _ban, _hakki)
                칸지도 = HwpDocMap.기본시간표지도(표, 자리)
                값 = New Dictionary(Of String, String)()
                ' Key "월1" becomes "월요일 1교시". Keys shorter than two characters are skipped, and a
                ' later duplicate key overwrites an earlier one.
                For Each kv In 자리                               '"월1" → "월요일 1교시" 등 (앱의 키/글과 맞춤)
                    If kv.Key.Length >= 2 Then 값(kv.Key.Substring(0, 1) & "요일 " & kv.Key.Substring(1) & "교시") = kv.Value
                Next
            Case "학사일정", "학년행사", "학교행사"
                값 = HwpDocMap.행사값(_hak, 슬롯)
                칸지도 = HwpDocMap.행사지도(표, 값)
            Case Else
                ' Slots without a table shape, such as 진도요약, are never filled in place.
                Return Nothing                                     '표가 아닌 것(진도요약)은 못 채움
        End Select
        ' A map built directly from the table takes priority; 값 is only used for the fallback path
        ' below when that map is Nothing.
        If 칸지도 IsNot Nothing Then Return 칸지도     '시간표・행사는 자리를 코드로 정한다(글자 추측 없음)
        If 값 Is Nothing OrElse 값.Count = 0 Then Return Nothing
        Dim 칸 = 표.칸들.Select(Function(x) Tuple.Create(x.순번, x.줄, x.칸, x.글)).ToList()
        ' Cell positions, row/column numbers and cell text are sent together with the value keys;
        ' each returned pair is (key, cell number).
        Dim 배정 = EduApiClient.DraftTableMap(_hak, 슬롯, 칸, 값.Keys.ToList())
        If 배정 Is Nothing OrElse 배정.Count = 0 Then Return Nothing
        Dim 결과 As New List(Of HwpDocMap.칸지도항목)
        For Each p In 배정
            Dim 글 As String = Nothing
            ' Pairs whose key is not among the local values are dropped, so only values this form
            ' produced are written into cells.
            If 값.TryGetValue(p.Item1, 글) Then 결과.Add(New HwpDocMap.칸지도항목() With {.순번 = p.Item2, .값 = 글, .설명 = p.Item1 & " → " & 글})
        Next
        ' An empty result collapses to Nothing, so callers only have to check for Nothing.
        Return If(결과.Count > 0, 결과, Nothing)
    End Function

    '━━━━━━━ 새로 고침 — 문서 안의 표를 최신 자료로 바꾸기 (이름표의 학년·반으로) ━━━━━━━
    Private Sub OnRefreshData(sender As Object, e As EventArgs) Handles btnRefreshData.Click
        Dim hwp = HwpInsert.열린한글잡기()
        If hwp Is Nothing Then
            대상확인() : EduMsg.Show(Me, "한글에서 문서를 먼저 열어 주세요.", Me.Text) : Return
        End If
        Dim 경로 = HwpInsert.열린문서이름(hwp)
        Dim 대상 = If(경로 = "", "(제목 없는 새 문서)", Path.GetFileName(경로))

        '우리 이름표(EASYEDU_*)부터 모은다.
        Dim 이름들 As List(Of String)
        Me.Cursor = Cursors.WaitCursor
        Try : 이름들 = HwpInsert.필드나열_PS헬퍼()
        Finally : Me.Cursor = Cursors.Default : End Try
        ' Only tables carrying EASYEDU_ field names can be refreshed, which means tables placed by
        ' this window's insert paths.
        If 이름들.Count = 0 Then
            EduMsg.Show(Me, "이 문서에는 우리 이름표(EASYEDU_*)가 없습니다." & vbCrLf &
                        "이 창에서 [커서 자리에 넣기]로 넣은 표부터 새로 고침이 됩니다.", Me.Text) : Return
        End If

        Dim 목록글 As New StringBuilder()
        For Each nm In 이름들 : 목록글.AppendLine(" · " & 이름표읽기(nm)) : Next
        If EduMsg.Show(Me, "「" & 대상 & "」에서 찾은 표 " & 이름들.Count & "개를 지금 자료로 바꿉니다." & vbCrLf &
                     목록글.ToString() & "계속할까요? (저장은 한글에서 직접 합니다)",
                       Me.Text, MessageBoxButtons.YesNo) <> DialogResult.Yes Then Return

        '바뀌기 전 회복본 — 파일에 먼저 복사해 둔다(새 문서는 덮어쓸 것이 없음)
        If 경로 <> "" AndAlso File.Exists(경로) Then
            Try
                Dim 회복 = Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp",
                           Path.GetFileNameWithoutExtension(경로) & "_교체전_" & DateTime.Now.ToString("HHmmss") & Path.GetExtension(경로))
                File.Copy(경로, 회복, True)
            Catch
            End Try
        End If
        btnRefreshData.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Dim 잘됨 As Integer = 0
        Try
            For Each nm In 이름들
                '이름표(EASYEDU_기본시간표_3-2)에서 슬롯·학년·반을 뽑아 같은 것으로 새로 만든다
                Dim 몫 = nm.Split("_"c)
                If 몫.Length < 3 Then Continue For
                Dim 슬롯 = 몫(1)
                Dim hak As Integer = _hak, ban As Integer = _ban
                Dim q = 몫(2).Split("-"c)
                ' Integer.TryParse sets its output to 0 on failure, and 조각만들기 then falls back to
                ' _hak or _ban. So "EASYEDU_학사일정_x-2" rebuilds with the form's hak and ban 2.
                If q.Length = 2 Then Integer.TryParse(q(0), hak) : Integer.TryParse(q(1), ban)
                Dim 조각 = 조각만들기(슬롯, hak, ban)
                If 조각 = "" Then Continue For
                ' Each table is replaced by its field name. Skipped names and failed replacements
                ' both leave 잘됨 unchanged, and the shortfall is reported below.
                If HwpInsert.표교체_PS헬퍼(nm, 조각) Then 잘됨 += 1
            Next
        Finally
            Me.Cursor = Cursors.Default : btnRefreshData.Enabled = True
        End Try
        lblDoc.Text = "「" & 대상 & "」 표 " & 잘됨 & "/" & 이름들.Count & "개를 새로 고쳤습니다 — 저장은 한글에서"
        If 잘됨 < 이름들.Count Then
            ' Only HwpInsert.LastError is shown, so when several tables fail the message reflects
            ' the last recorded error.
            EduMsg.Show(Me, "일부(" & (이름들.Count - 잘됨) & "개)는 바꾸지 못했습니다: " & HwpInsert.LastError, Me.Text)
        End If
    End Sub

    '━━━━━━━ 서버 문서함 — 올리고, 어느 PC에서든 내려받아 열기 ━━━━━━━
    Private Sub OnDocBox(sender As Object, e As EventArgs) Handles btnDocBox.Click
        Dim 시 = AppSettings.gCity, 학 = AppSettings.gSchool
        ' The server folder is keyed by city and school, so both must be set; one specific school
        ' name is also refused.
        If 시 = "" OrElse 학 = "" OrElse 학 = "이지에듀" Then
            EduMsg.Show(Me, "학교 정보가 없어 서버 문서함을 쓸 수 없습니다.", Me.Text) : Return
        End If
        ' The dialog is built in code. Its Font is a new object, which is why it is disposed
        ' separately after the form.
        Dim 창 As New System.Windows.Forms.Form() With {.Text = "서버 문서함 — " & 학, .FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterParent, .MinimizeBox = False, .MaximizeBox = False, .ClientSize = New Size(520, 380), .Font = New Font("맑은 고딕", 9.0F)}
        Dim 목록 As New ListView() With {.View = View.Details, .FullRowSelect = True, .HideSelection = False, .Location = New Point(12, 12), .Size = New Size(496, 290)}
        목록.Columns.Add("문서 이름", 260) : 목록.Columns.Add("크기", 80, HorizontalAlignment.Right) : 목록.Columns.Add("올린 시각", 140)
        Dim btn내려 As New Button() With {.Text = "내려받아 열기", .Location = New Point(12, 312), .Size = New Size(150, 36), .TextAlign = ContentAlignment.MiddleCenter}
        Dim btn올려 As New Button() With {.Text = "지금 문서 올리기", .Location = New Point(170, 312), .Size = New Size(150, 36), .TextAlign = ContentAlignment.MiddleCenter}
        Dim btn닫기 As New Button() With {.Text = "닫기", .Location = New Point(408, 312), .Size = New Size(100, 36), .TextAlign = ContentAlignment.MiddleCenter}
        창.Controls.AddRange(New Control() {목록, btn내려, btn올려, btn닫기})
        AddHandler btn닫기.Click, Sub() 창.Close()

        ' The same closure fills the list on open and again after a successful upload; the server
        ' listing is filtered by the 교육과정문서/ prefix.
        Dim 새로고침 As Action =
            Sub()
                목록.Items.Clear()
                Dim t = EduApiClient.ListDbSlots(시, 학, AppSettings.gYear, "교육과정문서/")
                If t Is Nothing Then
                    목록.Items.Add(New ListViewItem(New String() {"(서버에 연결하지 못했습니다)", "", ""}))
                Else
                    For Each r As DataRow In t.Rows
                        ' The prefix is stripped for display, while the full slot name is kept in
                        ' Tag for downloading.
                        Dim 이름 As String = CStr(r("slot")), 표시 = If(이름.StartsWith("교육과정문서/"), 이름.Substring("교육과정문서/".Length), 이름)
                        ' Size uses integer division, so 1536 bytes shows as "1 KB" and anything
                        ' under 1024 bytes shows as "0 KB".
                        Dim it As New ListViewItem(New String() {표시, CStr(CLng(r("size")) \ 1024) & " KB", CStr(r("time"))})
                        it.Tag = 이름 : 목록.Items.Add(it)
                    Next
                    If 목록.Items.Count = 0 Then 목록.Items.Add(New ListViewItem(New String() {"(아직 올린 문서가 없습니다)", "", ""}))
                End If
            End Sub
        AddHandler btn올려.Click,
            Sub()
                Dim hwp = HwpInsert.열린한글잡기()
                Dim 경로 As String = HwpInsert.열린문서이름(hwp)
                ' A document that has never been saved has no file to upload, so an empty path is
                ' rejected as well as a missing editor.
                If hwp Is Nothing OrElse 경로 = "" OrElse Not File.Exists(경로) Then
                    EduMsg.Show(창, "한글에서 저장된 문서를 먼저 열어 주세요." & vbCrLf &
                               "(제목 없는 새 문서는 한글에서 한 번 저장한 뒤 올릴 수 있습니다)", 창.Text)
                    Return
                End If
                Try
                    ' The upload sends the saved file, so unsaved changes trigger a warning. If
                    ' reading the Modified flag throws, the upload goes ahead without asking.
                    If CBool(hwp.XHwpDocuments.Active_XHwpDocument.Modified) Then
                        If EduMsg.Show(창, "저장하지 않은 변경이 있습니다 — 서버에는 **마지막 저장본**이 올라갑니다." & vbCrLf &
                                       "그래도 올릴까요? (한글에서 저장 후 올리면 최신이 올라갑니다)", 창.Text,
                                       MessageBoxButtons.YesNo) <> DialogResult.Yes Then Return
                    End If
                Catch
                End Try
                Dim fname As String = Path.GetFileName(경로)
                창.Cursor = Cursors.WaitCursor
                Try
                    Dim ok As Boolean? = EduApiClient.UploadDbFile(시, 학, "교육과정문서/" + fname, 경로, AppSettings.gYear, Nothing)
                    ' ok is a nullable Boolean; both False and Nothing take the failure branch.
                    If ok = True Then
                        새로고침.Invoke()
                        EduMsg.Show(창, "「" & fname & "」을(를) 올렸습니다 — 어느 PC에서든 이 문서함에서 내려받을 수 있습니다.", 창.Text)
                    Else
                        EduMsg.Show(창, "올리지 못했습니다(서버 연결을 확인해 주세요).", 창.Text)
                    End If
                Finally
                    창.Cursor = Cursors.Default
                End Try
            End Sub
        AddHandler btn내려.Click,
            Sub()
                ' Placeholder rows ("no connection", "nothing uploaded yet") have no Tag, so
                ' selecting one does nothing.
                If 목록.SelectedItems.Count = 0 OrElse 목록.SelectedItems(0).Tag Is Nothing Then Return
                Dim 이름 As String = CStr(목록.SelectedItems(0).Tag)
                Dim 표시 As String = If(이름.StartsWith("교육과정문서/"), 이름.Substring("교육과정문서/".Length), 이름)
                Dim 정보 = EduApiClient.GetDbInfo(시, 학, 이름, AppSettings.gYear)
                ' Item3 of the info tuple is the download address; a missing or empty value stops
                ' before any file is created.
                If 정보 Is Nothing OrElse (If(정보.Item3, "") = "") Then EduMsg.Show(창, "내려받기 주소를 받지 못했습니다.", 창.Text) : Return
                Dim 폴더 = Path.Combine(AppSettings.GetBasePath(), "한글출력자료")
                Directory.CreateDirectory(폴더)
                Dim 받을곳 = Path.GetFullPath(Path.Combine(폴더, 표시))
                ' The base path ends in a separator, so a name that resolves to the folder itself
                ' or outside it, for example one containing "..\", fails the StartsWith check.
                Dim 기준 = Path.GetFullPath(폴더).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
                If Not 받을곳.StartsWith(기준, StringComparison.OrdinalIgnoreCase) Then EduMsg.Show(창, "내려받을 수 없는 문서 이름입니다.", 창.Text) : Return
                창.Cursor = Cursors.WaitCursor
                Dim ok As Boolean = EduApiClient.DownloadDbFile(정보.Item3, 받을곳, Nothing)
                창.Cursor = Cursors.Default
                If Not ok Then EduMsg.Show(창, "내려받지 못했습니다.", 창.Text) : Return
                ' The shell opens the file with its associated program; a failure to launch is
                ' ignored because the download already succeeded.
                Try : Process.Start(New ProcessStartInfo(받을곳) With {.UseShellExecute = True}) : Catch : End Try
                창.Close()                                    '연 문서에도 지도가 필요 — 본 창이 다시 잰다
                대상확인()
            End Sub

        새로고침.Invoke()
        창.ShowDialog(Me)
        ' The font is taken before the form is disposed so it can be released afterwards.
        Dim 글꼴 = 창.Font
        창.Dispose()
        글꼴.Dispose()
    End Sub

    '"슬롯_hak-ban(-n)" → "슬롯 (학년 반)" — 화면용
    Private Function 이름표읽기(nm As String) As String
        ' The method uses the same split rules as OnRefreshData.
        Dim 몫 = nm.Split("_"c)
        If 몫.Length < 3 Then Return nm
        Dim q = 몫(2).Split("-"c)
        ' "EASYEDU_학사일정_3-2" shows as "학사일정 (3학년 2반)"; a suffix like "3-2-1" has three parts and
        ' shows only the slot.
        If q.Length = 2 Then Return 몫(1) & " (" & q(0) & "학년 " & q(1) & "반)"
        Return 몫(1)
    End Function

End Class
End Namespace
