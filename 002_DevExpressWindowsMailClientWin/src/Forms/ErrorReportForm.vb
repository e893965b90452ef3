' Collects an error report, feature request or question from a rich-text editor, along with an
' optional contact and attached files, and sends it on a background task. Questions go as a form
' POST to a Q&A web endpoint, with the first line as the subject. Error and feature reports go
' through ChatWebApi.Send as category-tagged text, followed by each embedded picture and each
' attached file through ChatWebApi.SendFile. The _sending flag and the disabled buttons keep one
' send in flight, and results return to the UI thread through BeginInvoke into QnaSendDone or
' SendDone. When ReportProg matches the value tested in 투게더색입히기, a strip lists the user's latest
' five reports and pushes the category row and editor down.
Imports System.IO
Imports System.Drawing
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Services
Imports Microsoft.Win32
Imports System.Linq

Namespace Forms
''' <summary>
''' 오류보고·제안 창.
''' 질문이면 제목(본문 첫 줄)·내용·연락처를 질문답변 사이트로 직접 보내고,
''' 그 외에는 글·그림·첨부 파일을 본사로 전송합니다.
''' </summary>
Public Class ErrorReportForm
  Inherits EduXtraForm

  ' 오류/기능 보고에 첨부할 스크린샷. 창을 닫으면 해제한다.
  Private _shot As Bitmap = Nothing
  ''' <summary>
  ''' Set just before a send starts and cleared only in QnaSendDone or SendDone; while True,
  ''' btnSend_Click and btnCapture_Click return at once, so a double click cannot start a second
  ''' upload.
  ''' </summary>
  Private _sending As Boolean = False
  Public LastPasteDiag As String = ""
  ''' <summary>
  ''' Header and button colour used only for the one ReportProg value; the hover and pressed shades
  ''' set in 투게더색입히기 are darker steps of it.
  ''' </summary>
  Private Shared ReadOnly 투게더색 As Color = Color.FromArgb(64, 167, 156)

  ''' <summary>
  ''' 갈래: "오류"(기본), "기능"(기능추가), "질문"(질문답변 사이트로 직접 전송)
  ''' </summary>
  Public Sub New(Optional 갈래 As String = "오류")
    InitializeComponent()
    Me.KeyPreview = True
    ' Any other value, including an empty string, falls back to the error category.
    Select Case 갈래
      Case "질문" : rbQna.Checked = True
      Case "기능" : rbIdea.Checked = True
      Case Else : rbErr.Checked = True
    End Select
    ' [추가] 갈래 칸 문구를 선택된 갈래와 맞게 바꾼다
    갈래문구갱신()
  End Sub

  Private Sub 투게더색입히기()
    ' Only that one ReportProg value recolours the form; otherwise the designer colours stay.
    If AppSettings.ReportProg <> "투게더" Then Exit Sub
    Try
      panHeader.BackColor = 투게더색
      btnSend.BackColor = 투게더색
      btnSend.FlatAppearance.MouseOverBackColor = Color.FromArgb(48, 140, 130)
      btnSend.FlatAppearance.MouseDownBackColor = Color.FromArgb(40, 120, 112)
    Catch
    End Try
  End Sub
  ' [추가] 투게더는 녹색 창제목
  Protected Overrides ReadOnly Property CaptionColorRef As Integer
    Get
      If AppSettings.ReportProg = "투게더" Then Return 10266432 ' RGB(64,167,156)
      Return MyBase.CaptionColorRef
    End Get
  End Property

  ''' <summary>
  ''' Shows the strip only for that ReportProg value; layout is recomputed only when visibility
  ''' actually changes, because 띠밀림 depends on pnlMine.Visible and the positioned controls would
  ''' otherwise keep the old offset.
  ''' </summary>
  Private Sub 띠보이기()
    Dim 투게 = (AppSettings.ReportProg = "투게더")
    투게더색입히기()
    If pnlMine.Visible <> 투게 Then
      pnlMine.Visible = 투게
      갈래문구갱신()
    End If
    If 투게 Then 띠채우기()
  End Sub
  Private Sub 띠채우기()
    ' Fetches the user's reports on a thread-pool thread so the dialog is not blocked by the
    ' network; the caller returns before any row is filled.
    Task.Run(Sub()
               Dim lst As List(Of MyReportsForm.내보고항목) = Nothing
               Dim il As String = ""
               ' A failed fetch leaves lst Nothing, which hides all five rows and shows the empty
               ' title; the exception text is kept only for the optional log below.
               Try : lst = MyReportsForm.내보고가져오기(5, "") : Catch ex As Exception : il = ex.Message : End Try
               ' Diagnostic dump written only when the environment variable is exactly 1; write
               ' failures are swallowed.
               If Environment.GetEnvironmentVariable("EASYEDU_MINELOG") = "1" Then
                 Try : IO.File.WriteAllText(IO.Path.Combine(Application.StartupPath, "mine.log"),
                    "키=" & ChatWebApi.MyClassSenderKey() & " 시도=" & ChatWebApi.MySido() & " 학교=" & ChatWebApi.MySchoolName() &
                    " 건수=" & If(lst Is Nothing, "없음(Nothing)", lst.Count.ToString()) & " 오류=" & il &
                    " 마지막오류=" & ServerApiClient.LastError, Encoding.UTF8) : Catch : End Try
               End If
               Try
                 ' Controls may only be touched on the UI thread; BeginInvoke throws if the form
                 ' is closed or has no handle, and the Catch below drops the update in that case.
                 Me.BeginInvoke(Sub()
                                  ' Kept so 띠줄클릭 maps a row index back to the same item that is
                                  ' displayed.
                                  _띠항목 = lst
                                  For i As Integer = 0 To 4
                                    ' Rows beyond the list are hidden; e.g. with 2 reports, rows 0
                                    ' and 1 show and rows 2 to 4 are hidden.
                                    Dim 있음 = lst IsNot Nothing AndAlso i < lst.Count
                                    pnlMineRow(i).Visible = 있음
                                    If Not 있음 Then Continue For
                                    Dim o = lst(i)
                                    lblMineKind(i).Text = o.갈래
                                    lblMineKind(i).BackColor = 갈래색(o.갈래)
                                    ' An empty status is shown as 접수 and coloured by that label.
                                    Dim 상태글 = If(o.상태 = "", "접수", o.상태)
                                    lblMineState(i).Text = 상태글
                                    lblMineState(i).BackColor = 상태색(상태글)
                                    ' Line breaks become spaces so a multi-line body fits the
                                    ' single-line label; & "" turns a Nothing body into an empty
                                    ' string.
                                    lblMineText(i).Text = (o.본문 & "").Replace(vbCrLf, " ").Replace(vbLf, " ")
                                    lblMineBadge(i).Text = If((o.답변 & "") <> "", "💬 답변 있음", "")
                                  Next
                                  lblMineTitle.Text = "📋 내가 보낸 보고" & If(lst Is Nothing OrElse lst.Count = 0, "  — 아직 없어요", "")
                                End Sub)
               Catch : End Try
             End Sub)
  End Sub
  ''' <summary>
  ''' Maps a report category to its label colour; unknown categories get neutral grey.
  ''' </summary>
  Private Shared Function 갈래색(k As String) As Color
    Select Case k
      Case "오류" : Return Color.FromArgb(220, 80, 80)
      Case "기능" : Return Color.FromArgb(230, 140, 0)
      Case "질문" : Return Color.FromArgb(41, 128, 185)
      Case Else : Return Color.FromArgb(120, 130, 145)
    End Select
  End Function
  ''' <summary>
  ''' Finished states share green, 검토중 is orange, and everything else, including 접수, is grey.
  ''' </summary>
  Private Shared Function 상태색(st As String) As Color
    If st = "완료" OrElse st = "반영" OrElse st = "고침" Then Return Color.FromArgb(20, 155, 100)
    If st = "검토중" Then Return Color.FromArgb(230, 140, 0)
    Return Color.FromArgb(120, 130, 145)
  End Function
  ' 띠에 보이는 내 보고 항목(줄을 누르면 그 항목을 연다)
  Private _띠항목 As List(Of MyReportsForm.내보고항목) = Nothing
  ''' <summary>
  ''' Handles clicks on a row panel or any of its direct children, as wired in 첨부단추앞으로.
  ''' </summary>
  Private Sub 띠줄클릭(sender As Object, e As EventArgs)
    Try
      Dim c = TryCast(sender, Control)
      ' Walks up the parent chain until it reaches a panel named pnlMineRowN; e.g. a click on a
      ' label inside pnlMineRow2 climbs one level and yields index 2.
      Do While c IsNot Nothing AndAlso Not (TypeOf c Is Panel AndAlso c.Name.StartsWith("pnlMineRow"))
        c = c.Parent
      Loop
      If c Is Nothing Then Exit Sub
      ' The index is parsed from the name suffix, so the row panels must keep the
      ' pnlMineRow-plus-number naming.
      Dim 번호 = CInt(c.Name.Substring("pnlMineRow".Length))
      ' Guards against a row clicked after the list shrank or before any fetch completed.
      If _띠항목 Is Nothing OrElse 번호 >= _띠항목.Count Then Exit Sub
      Using 창 As New MyReportDetailForm(_띠항목(번호))
        창.ShowDialog(Me)
        ' The strip is refetched only when the detail dialog reports a change.
        If 창.Changed Then 띠채우기()
      End Using
    Catch : End Try
  End Sub
  ''' <summary>
  ''' After the full-list dialog closes, the strip is always refreshed, since changes made there are
  ''' not reported back.
  ''' </summary>
  Private Sub 띠전체보기(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkMineAll.LinkClicked
    Try
      Using 창 As New MyReportsForm
        창.ShowDialog(Me)
      End Using
      띠채우기()
    Catch : End Try
  End Sub
  ' [추가] 내 보고 띠가 켜져 있으면(투게더) 갈래 칸을 그만큼 아래로 내려준다.
  Private ReadOnly Property 띠밀림 As Integer
    Get
      ' Adds a 10 px gap below the strip; 0 when the strip is hidden, so controls sit at their
      ' base positions.
      Return If(pnlMine.Visible, pnlMine.Height + 10, 0)
    End Get
  End Property

  ''' <summary>
  ''' Runs on every category radio change and on load; shifts the category row, contact box, search
  ''' controls and editor down by 띠밀림 and swaps the titles and guide text.
  ''' </summary>
  Private Sub 갈래문구갱신() Handles rbErr.CheckedChanged, rbIdea.CheckedChanged, rbQna.CheckedChanged
    Dim 질문모드 = rbQna.Checked
    Dim 밀림 = 띠밀림
    ' 갈래 고르는 줄을 띠 아래로 (기본 위치가 120)
    rbErr.Top = 120 + 밀림 : rbIdea.Top = 120 + 밀림 : rbQna.Top = 120 + 밀림
    ' Contact label and box use their own base tops so they line up with the radio row; every base
    ' value shifts by the same 밀림.
    lblContact.Top = 123 + 밀림 : txtContact.Top = 118 + 밀림
    ' btnSearch follows panSearch's top after the shift.
    lblSearchHint.Top = 162 + 밀림 : panSearch.Top = 194 + 밀림 : btnSearch.Top = panSearch.Top
    ' 검색창은 질문답변일 때만
    lblSearchHint.Visible = 질문모드 : panSearch.Visible = 질문모드 : btnSearch.Visible = 질문모드
    lblGuide.Visible = Not 질문모드
    If 질문모드 Then
      Me.Text = "질문하기"
      lblTitle.Text = "📋 질문하기"
      lblNotice.Text = "질문은 담당자에게 전달됩니다. 답변은 아래 [내가 보낸 보고 보기]에서 확인할 수 있어요."
      lblSearchHint.Text = "먼저 같은 질문이 이미 있는지 찾아보고, 없으면 아래에 적어 주세요"
      ' Question mode leaves room for the search row, so the editor starts lower and its height
      ' shrinks by the same offset to keep its bottom at 774; e.g. with a 100 px strip, 밀림 is 110
      ' and the editor spans 358 to 774.
      pnlEditor.SetBounds(28, 248 + 밀림, 1004, 526 - 밀림)
    ElseIf rbIdea.Checked Then
      Me.Text = "오류보고·제안"
      lblTitle.Text = "📋 오류보고·제안"
      lblNotice.Text = "제안은 실시간으로 본사에 전달되어, 검토 후 업데이트에 반영됩니다."
      lblGuide.Text = "어떤 기능이 있으면 좋을지 적어 주세요."
      lblGuide.Location = New System.Drawing.Point(26, 164 + 밀림)
      ' Both report modes put the editor right under the guide label at 194, which also ends it at
      ' 774.
      pnlEditor.SetBounds(28, 194 + 밀림, 1004, 580 - 밀림)
    Else
      Me.Text = "오류보고·제안"
      lblTitle.Text = "📋 오류보고·제안"
      lblNotice.Text = "보고는 실시간으로 본사에 전달되어, 최대한 빠르게 업데이트에 반영됩니다."
      lblGuide.Text = "어느 화면에서 무엇을 하다 어떻게 되었는지 적어 주세요."
      lblGuide.Location = New System.Drawing.Point(26, 164 + 밀림)
      pnlEditor.SetBounds(28, 194 + 밀림, 1004, 580 - 밀림)
    End If
  End Sub

  ' [추가] 띠 줄(및 자식)에 클릭 이벤트를 물려, 띠를 누르면 그 항목의 내 보고가 열린다.
  Private Sub 첨부단추앞으로() Handles Me.Load
    Try
      For i As Integer = 0 To 4
        ' Only direct children get the handler; 띠줄클릭 still finds the row by walking up the
        ' parents.
        AddHandler pnlMineRow(i).Click, AddressOf 띠줄클릭
        For Each child As Control In pnlMineRow(i).Controls
          AddHandler child.Click, AddressOf 띠줄클릭
        Next
      Next
      띠보이기()
    Catch : End Try
    ' [추가] 파일첨부 단추를 화면캡처 옆에 나란히, 첨부 목록은 그 오른쪽에
    Try
      ' Placed relative to btnCapture at run time, so moving the capture button in the designer
      ' moves these too; BringToFront keeps them above overlapping controls.
      btnAttach.Top = btnCapture.Top
      btnAttach.Left = btnCapture.Right + 12
      btnAttach.Height = btnCapture.Height
      lblAttachList.Top = btnCapture.Top + 2
      lblAttachList.Left = btnAttach.Right + 14
      btnAttach.BringToFront()
      lblAttachList.BringToFront()
    Catch : End Try
  End Sub

#Region " 검색칸 안내(빈 칸 글씨) "
  ''' <summary>
  ''' Win32 SendMessage with a string lParam, used only to set the empty-box hint text.
  ''' </summary>
  <DllImport("user32.dll", CharSet:=CharSet.Unicode)>
  Private Shared Function SendMessage(hWnd As IntPtr, msg As Integer, wParam As IntPtr, lParam As String) As IntPtr
  End Function
  Private Const EM_SETCUEBANNER As Integer = &H1501
  Private Sub 검색칸안내설정() Handles Me.Load
    ' EM_SETCUEBANNER with wParam 1 keeps the hint visible even while the box has focus; on
    ' failure the box simply has no hint.
    Try : SendMessage(txtSearch.Handle, EM_SETCUEBANNER, New IntPtr(1), "궁금한 내용을 입력하고 검색하세요") : Catch : End Try
  End Sub
#End Region

#Region " 검색(홈페이지에서 같은 질문·답변 찾기) "
  ''' <summary>
  ''' Any key except Enter is ignored, and SuppressKeyPress stops the Enter from reaching the box.
  ''' </summary>
  Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click, txtSearch.KeyDown
    ' 검색칸에서 엔터(KeyDown) / 검색 단추 클릭 둘 다 이 한 함수로 처리한다
    If TypeOf e Is KeyEventArgs Then
      If CType(e, KeyEventArgs).KeyCode <> Keys.Enter Then Exit Sub
      CType(e, KeyEventArgs).SuppressKeyPress = True
    End If
    Dim kw = txtSearch.Text.Trim()
    ' Empty or whitespace input only returns focus to the box.
    If kw = "" Then txtSearch.Focus() : Exit Sub
    ' 홈페이지(회원이 아니어도 조회 가능) 질문답변 게시판에서 같은 내용 찾기
    Try
      ' Each value is escaped so spaces and Korean characters survive in the query string; the
      ' search covers both subject and content.
      Dim url = "http://qna-site.example/bbs/board.php?bo_table=qna" &
                "&sca=" & Uri.EscapeDataString("이지에듀") &
                "&sfl=" & Uri.EscapeDataString("wr_subject||wr_content") &
                "&stx=" & Uri.EscapeDataString(kw)
      ' UseShellExecute opens the page in the default browser.
      Process.Start(New ProcessStartInfo(url) With {.UseShellExecute = True})
    Catch ex As Exception
      EduMsg.Show("검색 창을 열지 못했습니다: " & ex.Message, "질문답변", MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Try
  End Sub
#End Region

#Region " 리치 문서편집기(RichEditControl) — 글자모양·색·굵기·그림 "
  ' 글머리(lblGuide) 아래 공간을 모두 차지하는 편집기. 사진 붙여넣기·그림 삽입·서식 지원.

  ' 본문 끝에 그림을 붙인다
  Private Sub 그림넣기(img As Image)
    Try
      ' Appends at the end of the document, not at the caret.
      txtBody.Document.Images.Append(img)
    Catch
    End Try
  End Sub

  ' 글자 속성(글꼴·크기·굵게/기울임/밑줄/색) 편집을 선택영역에 적용한다.
  Private Sub 글자속성(apply As Action(Of DevExpress.XtraRichEdit.API.Native.CharacterProperties))
    ' Character edits are bracketed by BeginUpdateCharacters and EndUpdateCharacters on the
    ' current selection; focus then returns to the editor so typing continues there.
    Try
      Dim doc = txtBody.Document
      Dim sel = doc.Selection
      Dim cpx = doc.BeginUpdateCharacters(sel)
      apply(cpx)
      doc.EndUpdateCharacters(cpx)
      txtBody.Focus()
    Catch
    End Try
  End Sub

  Private Sub btnBold_Click(sender As Object, e As EventArgs) Handles btnBold.Click
    글자속성(Sub(cp) cp.Bold = Not cp.Bold)
  End Sub
  Private Sub btnItalic_Click(sender As Object, e As EventArgs) Handles btnItalic.Click
    글자속성(Sub(cp) cp.Italic = Not cp.Italic)
  End Sub
  Private Sub btnUnderline_Click(sender As Object, e As EventArgs) Handles btnUnderline.Click
    글자속성(Sub(cp) cp.Underline = If(cp.Underline = DevExpress.XtraRichEdit.API.Native.UnderlineType.Single,
                                       DevExpress.XtraRichEdit.API.Native.UnderlineType.None,
                                       DevExpress.XtraRichEdit.API.Native.UnderlineType.Single))
  End Sub

  ' 글꼴 이름 콤보 변경 → 선택영역 글자모양에 반영
  Private Sub cboFont_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboFont.SelectedIndexChanged
    If cboFont.SelectedItem Is Nothing Then Exit Sub
    Dim fontName = cboFont.SelectedItem.ToString()
    글자속성(Sub(cp) cp.FontName = fontName)
  End Sub

  ' 글자 크기 콤보 변경 → 선택영역 글자모양에 반영
  Private Sub cboSize_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSize.SelectedIndexChanged
    ' Uses the combo text, so a typed size works too; non-numeric text is ignored.
    Dim ptSize As Single
    If Single.TryParse(cboSize.Text, ptSize) Then
      글자속성(Sub(cp) cp.FontSize = ptSize)
    End If
  End Sub

  Private Sub btnFontColor_Click(sender As Object, e As EventArgs) Handles btnFontColor.Click
    Using dlg As New ColorDialog()
      If dlg.ShowDialog(Me) = DialogResult.OK Then
        Dim chosen As Color = dlg.Color
        글자속성(Sub(cp) cp.ForeColor = chosen)
      End If
    End Using
  End Sub

  ' [추가] 파일 첨부 — 선택한 파일을 첨부 목록에 모아 두고,
  ' 보내기를 누르면 그 파일들을 본사로 함께 보낸다.
  Private ReadOnly _첨부파일들 As New List(Of String)
  ''' <summary>
  ''' Missing files are skipped, files over 200 MB (209,715,200 bytes) are refused with a message,
  ''' and a path already in the list is not added twice.
  ''' </summary>
  Private Sub btnAttach_Click(sender As Object, e As EventArgs) Handles btnAttach.Click
    Using 창 As New OpenFileDialog With {
      .Title = "첨부할 파일 고르기",
      .Filter = "모든 파일|*.*|한글·문서|*.hwp;*.hwpx;*.pdf;*.doc;*.docx;*.xls;*.xlsx;*.ppt;*.pptx|그림|*.png;*.jpg;*.jpeg;*.gif;*.bmp",
      .Multiselect = True}
      If 창.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
      For Each f In 창.FileNames
        Try
          Dim fi As New FileInfo(f)
          If Not fi.Exists Then Continue For
          If fi.Length > 200L * 1024 * 1024 Then
            EduMsg.Show(fi.Name & " 은(는) 너무 큽니다(200MB까지).", "파일 첨부",
                   MessageBoxButtons.OK, MessageBoxIcon.Information)
            Continue For
          End If
          If Not _첨부파일들.Contains(f) Then _첨부파일들.Add(f)
        Catch
        End Try
      Next
      첨부목록갱신()
    End Using
  End Sub
  ' 첨부한 파일 이름을 목록 칸에 표시(없으면 비우고 안내 글을 다시 보인다)
  Private Sub 첨부목록갱신()
    ' An empty list restores the narrow label and the original hint; otherwise the label widens
    ' and shows file names only, separated by three spaces.
    If _첨부파일들.Count = 0 Then
      lblAttachList.Text = ""
      lblAttachList.Size = New Size(150, 36) ' 단추 옆 칸으로 되돌림
      lblAttach.Visible = True
    Else
      lblAttach.Visible = False
      lblAttachList.Size = New Size(660, 36)
      Dim 이름s = _첨부파일들.Select(Function(p) IO.Path.GetFileName(p)).ToList()
      lblAttachList.Text = "📎 " & String.Join("   ", 이름s) & "   (지우려면 누르세요)"
    End If
  End Sub
  ' 파일 첨부칸을 누르면 물어본 뒤 첨부한 파일을 모두 뺀다.
  Private Sub lblAttachList_Click(sender As Object, e As EventArgs) Handles lblAttachList.Click
    ' Removal is all-or-nothing and happens only after a confirmation.
    If _첨부파일들.Count = 0 Then Exit Sub
    If EduMsg.Show("첨부한 파일을 모두 뺄까요?", "파일 첨부",
               MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub
    _첨부파일들.Clear()
    첨부목록갱신()
  End Sub

  Private Sub btnInsImage_Click(sender As Object, e As EventArgs) Handles btnInsImage.Click
    Using dlg As New OpenFileDialog With {
      .Filter = "그림 파일|*.png;*.jpg;*.jpeg;*.bmp;*.gif",
      .Title = "그림 넣기"}
      If dlg.ShowDialog(Me) = DialogResult.OK Then
        Try
          ' Copying into a new Bitmap lets the source be disposed, which releases the file lock
          ' Image.FromFile holds.
          Using src = Image.FromFile(dlg.FileName)
            그림넣기(New Bitmap(src))
          End Using
        Catch
        End Try
      End If
    End Using
  End Sub

  ' 문서에서 전송용 재료를 추출한다.
  '   1) 글: 텍스트(순서대로). 그림 자리에는 적지 않는다.
  '   2) 사진: 본문에 들어 있는 그림(붙여넣기 사진 포함)을 순서대로 PNG 바이트 목록으로
  Private Function 문서추출() As Tuple(Of String, List(Of Byte()))
    ' Returns the body text with picture positions skipped, plus each picture as PNG bytes in
    ' document order; on any error, whatever was collected so far is returned.
    Dim 그림들 As New List(Of Byte())
    Dim 본문글 As String = ""
    Try
      Dim doc = txtBody.Document
      ' 본문에 들어 있는 그림을 문서 앞에서부터 순서대로 수집한다
      Dim imgs As New List(Of DevExpress.XtraRichEdit.API.Native.DocumentImage)()
      For Each di In doc.Images
        imgs.Add(di)
      Next
      ' Sorted by start position so the text pieces and the picture list keep document order.
      imgs.Sort(Function(a, b) a.Range.Start.ToInt().CompareTo(b.Range.Start.ToInt()))

      Dim 글 As New StringBuilder()
      ' cur marks the end of text already copied. Example: in ab[pic]cd the picture spans 2 to 3,
      ' so ab is taken, cur becomes 3, and the remaining 2 positions give cd, producing abcd and
      ' one picture.
      Dim cur As Integer = doc.Range.Start.ToInt()
      For i As Integer = 0 To imgs.Count - 1
        Dim s As Integer = imgs(i).Range.Start.ToInt()
        If s > cur Then 글.Append(doc.GetText(doc.CreateRange(cur, s - cur)))
        ' Math.Max keeps cur from moving backwards if ranges overlap.
        cur = Math.Max(cur, imgs(i).Range.End.ToInt())
        그림들.Add(그림png(imgs(i).Image.NativeImage))
      Next
      Dim 남은 As Integer = doc.Range.End.ToInt() - cur
      If 남은 > 0 Then 글.Append(doc.GetText(doc.CreateRange(cur, 남은)))
      본문글 = 글.ToString().Trim()
    Catch
    End Try
    Return Tuple.Create(본문글, 그림들)
  End Function

  ''' <summary>
  ''' Re-encodes any image as PNG; a failed save yields an empty array, which the caller still adds
  ''' to the list.
  ''' </summary>
  Private Shared Function 그림png(src As Image) As Byte()
    Try
      Using ms As New MemoryStream()
        src.Save(ms, Imaging.ImageFormat.Png)
        Return ms.ToArray()
      End Using
    Catch
      Return New Byte() {}
    End Try
  End Function
#End Region

  ''' <summary>
  ''' Resets the screenshot state, sets the editor defaults, fills the font and size combos and
  ''' restores the last contact from the current user's registry key.
  ''' </summary>
  Private Sub ErrorReportForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    _shot = Nothing
    chkShot.Checked = False
    chkShot.Enabled = False

    ' 본문 편집기(리치 문서편집기) 시작: 글꼴·크기 기본값 지정
    Try
      txtBody.Document.DefaultCharacterProperties.FontName = "맑은 고딕"
      txtBody.Document.DefaultCharacterProperties.FontSize = 12.0F
    Catch
    End Try

    ' 글꼴/크기 콤보 채우기
    Try
      cboFont.Items.AddRange({"맑은 고딕", "굴림", "돋움", "바탕", "궁서", "HY헤드라인M", "Arial"})
      cboFont.SelectedItem = "맑은 고딕"
      cboSize.Items.AddRange({"9", "10", "11", "12", "14", "16", "18", "20", "24", "28", "36"})
      cboSize.SelectedItem = "12"
    Catch
    End Try

    ' 연락처: 이전에 적어두었으면 기본으로 채워준다
    Try
      Using rk = Registry.CurrentUser.OpenSubKey(AppSettings.RegRoot)
        ' A missing key or value leaves the box empty.
        If rk IsNot Nothing Then txtContact.Text = Convert.ToString(rk.GetValue("오류보고연락처", ""))
      End Using
    Catch
    End Try

    갈래문구갱신()
  End Sub

  ''' <summary>
  ''' 전송: 질문이면 질문답변 사이트로 직접,
  ''' 그 외에는 갈래 꼬리표를 붙여 글·그림·첨부 파일을 본사로 보낸다.
  ''' </summary>
  Private Sub btnSend_Click(sender As Object, e As EventArgs) Handles btnSend.Click
    ' Ignores presses while a send is still in progress.
    If _sending Then Exit Sub

    ' 문서(리치에디터)에서 글과 그림들 추출 (번호 매기지 않는다)
    Dim 추출 = 문서추출()
    Dim 글 As String = 추출.Item1
    Dim 사진들 As List(Of Byte()) = 추출.Item2

    ' 첨부한 파일
    Dim 첨부목록 As New List(Of String)(_첨부파일들)

    ' Rejects only when there is no text, no picture and no attached file.
    If 글 = "" AndAlso 사진들.Count = 0 AndAlso 첨부목록.Count = 0 Then
      EduMsg.Show("내용을 적어 주세요.", "오류보고·제안", MessageBoxButtons.OK, MessageBoxIcon.Information)
      txtBody.Focus() : Exit Sub
    End If
    ' Picture-only or file-only reports get placeholder text, so the message body is never empty.
    If 글 = "" Then 글 = If(첨부목록.Count > 0, "(첨부 보고)", "(그림 보고)")

    ' 연락처(선택) — 본사가 보고 바로 회신할 수 있도록, 본문 끝에 덧붙인다.
    Dim 연락처 = txtContact.Text.Trim()
    ' The contact goes on its own last line, so QnaSend's subject, taken from the first line, does
    ' not include it.
    If 연락처 <> "" Then 글 &= vbCrLf & "(연락처: " & 연락처 & ")"

    ' 다음에 열었을 때 기억해 둔다
    Try
      ' CreateSubKey opens or creates the key; the value is saved even when empty, which clears an
      ' older contact.
      Using rk = Registry.CurrentUser.CreateSubKey(AppSettings.RegRoot)
        rk.SetValue("오류보고연락처", 연락처)
      End Using
    Catch
    End Try

    ' 질문: 질문답변 사이트로 직접 보낸다
    If rbQna.Checked Then
      ' Question path: pictures and attached files are not sent; only the extracted text with the
      ' contact goes to QnaSend, and QnaSendDone clears _sending.
      _sending = True
      btnSend.Enabled = False : btnCancel.Enabled = False
      btnSend.Text = "보내는 중…"
      QnaSend(글)
      Exit Sub
    End If

    ' 갈래 꼬리표: 본문 앞에 [오류]/[기능]을 붙인다
    Dim 꼬리표 As String = ""
    ' Only rbErr gets [오류]; feature mode gets [기능].
    If rbErr.Checked Then 꼬리표 = "[오류] " Else 꼬리표 = "[기능] "

    Dim 화면 As Boolean = (chkShot.Checked AndAlso _shot IsNot Nothing)

    _sending = True
    btnSend.Enabled = False : btnCancel.Enabled = False
    btnSend.Text = "보내는 중…"
    ' Network work runs off the UI thread; ok and 첨부실패 are captured and passed back through
    ' BeginInvoke.
    Task.Run(Sub()
               Dim ok As Boolean = False
               Dim 첨부실패 As String = ""
               Try
                 ' 대상코드는 0으로 보낸다.
                 Dim 대상코드 As Long = 0
                 ' The text message is sent first, and files are uploaded only if it succeeds; ok
                 ' reflects this message alone, so file failures still count as sent.
                 ok = ChatWebApi.Send("suggest", 꼬리표 & 글, 0L, "", "", 대상코드, "", ChatWebApi.MyClassSenderKey())

                 If ok Then
                   ' 띠 새로고침 : 방금 보낸 보고를 바로 띠에 올린다
                   Try
                     Me.BeginInvoke(Sub()
                                      ' Refreshes the strip right away when it is shown.
                                      If pnlMine.Visible Then 띠채우기()
                                    End Sub)
                   Catch : End Try
                   ' 첨부파일 전송: 문서의 사진을 먼저, 그 다음 화면 캡처, 다음은 첨부 파일
                   Dim 번호 As Integer = 0
                   ' Each picture is written to a uniquely named temp PNG (index plus millisecond
                   ' timestamp), uploaded, then deleted; a non-empty return from SendFile is
                   ' treated as error text.
                   For Each 바이트 In 사진들
                     번호 += 1
                     Try
                       Dim tmp = IO.Path.Combine(IO.Path.GetTempPath(),
                                 "오류보고_그림" & 번호 & "_" & Date.Now.ToString("MMdd_HHmmssfff") & ".png")
                       IO.File.WriteAllBytes(tmp, 바이트)

                       Dim 실패 As String = ChatWebApi.SendFile("suggest", tmp, 0L, "", ChatWebApi.MyClassSenderKey()) & ""
                       ' Failures accumulate into one space-separated string such as 그림2:message.
                       If 실패 <> "" Then 첨부실패 = (첨부실패 & " 그림" & 번호 & ":" & 실패).Trim()
                       Try : IO.File.Delete(tmp) : Catch : End Try
                     Catch ex As Exception
                       첨부실패 = (첨부실패 & " 그림" & 번호 & ":" & ex.Message).Trim()
                     End Try
                   Next

                   If 화면 Then
                     Try
                       Dim tmp = IO.Path.Combine(IO.Path.GetTempPath(),
                                 "오류보고_화면_" & Date.Now.ToString("MMdd_HHmmssfff") & ".png")
                       _shot.Save(tmp, Imaging.ImageFormat.Png)

                       Dim 실패 As String = ChatWebApi.SendFile("suggest", tmp, 0L, "", ChatWebApi.MyClassSenderKey()) & ""
                       If 실패 <> "" Then 첨부실패 = (첨부실패 & " 화면:" & 실패).Trim()
                       Try : IO.File.Delete(tmp) : Catch : End Try
                     Catch ex As Exception
                       첨부실패 = (첨부실패 & " 화면:" & ex.Message).Trim()
                     End Try
                   End If

                   ' [추가] 첨부한 파일 전송
                   For Each 파일 In 첨부목록
                     Try
                       ' Files deleted since being attached are skipped silently.
                       If Not IO.File.Exists(파일) Then Continue For
                       Dim 실패 As String = ChatWebApi.SendFile("suggest", 파일, 0L, "", ChatWebApi.MyClassSenderKey()) & ""
                       If 실패 <> "" Then 첨부실패 = (첨부실패 & " " & IO.Path.GetFileName(파일) & ":" & 실패).Trim()
                     Catch ex As Exception
                       첨부실패 = (첨부실패 & " " & IO.Path.GetFileName(파일) & ":" & ex.Message).Trim()
                     End Try
                   Next

                   ' Failures are appended to error.log beside the program and are also shown by
                   ' SendDone.
                   If 첨부실패 <> "" Then
                     Try
                       IO.File.AppendAllText(IO.Path.Combine(AppContext.BaseDirectory, "error.log"),
                            "[" & Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & "] 오류보고 첨부 실패" & Environment.NewLine &
                            첨부실패 & Environment.NewLine & Environment.NewLine)
                     Catch
                     End Try
                   End If
                 End If
               Catch
                 ' Any unexpected exception marks the whole send as failed.
                 ok = False
               End Try
               Try
                 Me.BeginInvoke(Sub() SendDone(ok, 첨부실패))
               Catch
               End Try
             End Sub)
  End Sub

  ''' <summary>질문답변 사이트로 직접 등록. 본문 첫 줄로 제목을, 전체로 내용을 만든다.</summary>
  Private Sub QnaSend(body As String)
    ' Settings and the contact are read on the UI thread before the task starts.
    Dim gu = AppSettings.gCity, gs = AppSettings.gSchool
    ' Normalising CRLF to LF lets one IndexOf find the first line; e.g. a 55-character first line
    ' is cut to 40 characters, and a blank first line becomes 질문.
    Dim first = body.Replace(vbCrLf, vbLf)
    Dim i = first.IndexOf(vbLf)
    Dim subject = If(i >= 0, first.Substring(0, i), first)
    subject = subject.Trim()
    If subject.Length > 40 Then subject = subject.Substring(0, 40)
    If subject = "" Then subject = "질문"
    Dim con = body
    ' Negative grade or class values are sent as 0.
    Dim hak = Math.Max(0, AppSettings.gHaknyun), ban = Math.Max(0, AppSettings.gBan)
    Dim tel = txtContact.Text.Trim()
    Task.Run(Sub()
               Dim rc As Boolean = False
               Try
                 Dim formBody As String =
                   "prog_key=" & Uri.EscapeDataString("YOUR_QNA_PROG_KEY") &
                   "&area=" & Uri.EscapeDataString(gu) &
                   "&school=" & Uri.EscapeDataString(gs) &
                   "&subject=" & Uri.EscapeDataString(subject) &
                   "&content=" & Uri.EscapeDataString(con) &
                   "&year=" & hak & "&class=" & ban &
                   "&tel=" & Uri.EscapeDataString(tel)
                 Dim data As Byte() = Encoding.UTF8.GetBytes(formBody)
                 ' The endpoint comes from ServerSettings, with a built-in fallback.
                 Dim req As HttpWebRequest = CType(WebRequest.Create(ServerSettings.Value("QnaUrl", "http://qna-site.example/qna_add.php")), HttpWebRequest)
                 ' Form-encoded POST with a 20 s timeout; ContentLength must match the UTF-8 byte
                 ' count, not the string length.
                 req.Method = "POST" : req.ContentType = "application/x-www-form-urlencoded" : req.Timeout = 20000 : req.ContentLength = data.Length
                 Using s As Stream = req.GetRequestStream() : s.Write(data, 0, data.Length) : End Using
                 Dim resp As String
                 Using res As WebResponse = req.GetResponse()
                   Using r As New StreamReader(res.GetResponseStream(), Encoding.UTF8)
                     resp = r.ReadToEnd()
                   End Using
                 End Using
                 ' Success is decided by the literal text "ok":true in the reply; any other reply
                 ' or any exception counts as failure.
                 rc = resp.Contains("""ok"":true")
               Catch
                 rc = False
               End Try
               Try
                 Me.BeginInvoke(Sub() QnaSendDone(rc))
               Catch
               End Try
             End Sub)
  End Sub

  ''' <summary>
  ''' On success the form closes; on failure the buttons are re-enabled so the user can retry with
  ''' the same content.
  ''' </summary>
  Private Sub QnaSendDone(ok As Boolean)
    _sending = False
    If ok Then
      EduMsg.Show("홈페이지 질문답변에 올렸습니다." & vbCrLf &
             "답변은 홈페이지 질문답변에서 확인하실 수 있어요.",
             "질문답변", MessageBoxButtons.OK, MessageBoxIcon.Information)
      Me.Close()
    Else
      btnSend.Enabled = True : btnCancel.Enabled = True
      btnSend.Text = "보내기"
      EduMsg.Show("보내지 못했습니다. 인터넷 연결을 확인해 주세요.",
             "질문답변", MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End If
  End Sub

  ''' <summary>
  ''' Partial file failures still close the form but are listed in the message; the attachment list
  ''' is cleared only on success.
  ''' </summary>
  Private Sub SendDone(ok As Boolean, fileErr As String)
    _sending = False
    If ok Then
      Dim 안내 = "전송완료"
      If fileErr <> "" Then 안내 &= vbCrLf & vbCrLf & "다만 붙이지 못한 것이 있습니다: " & fileErr
      _첨부파일들.Clear() ' 보냈으니 첨부목록도 비운다
      EduMsg.Show(안내, "오류보고·제안", MessageBoxButtons.OK, MessageBoxIcon.Information)
      Me.Close()
    Else
      btnSend.Enabled = True : btnCancel.Enabled = True
      btnSend.Text = "보내기"
      EduMsg.Show("보내지 못했습니다. 인터넷 연결을 확인해 주세요.",
             "오류보고·제안", MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End If
  End Sub

  Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
    Me.Close()
  End Sub

#Region " 화면 캡처(윈도우도구) — 이 창을 비켜 화면을 찍고, 그림으로 붙인다 "
  <DllImport("user32", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
  Private Shared Function GetClipboardSequenceNumber() As UInteger
  End Function
  Private _capTimer As Timer = Nothing
  Private _capSeqBefore As UInteger = 0
  Private _capDeadline As Date
  ''' <summary>
  ''' Minimises this window, opens the Windows snipping tool through the ms-screenclip: URI, and
  ''' starts polling the clipboard.
  ''' </summary>
  Private Sub btnCapture_Click(sender As Object, e As EventArgs) Handles btnCapture.Click
    If _sending Then Exit Sub
    Try
      ' Remembers the clipboard sequence number from before the capture; any later clipboard
      ' change increments it.
      _capSeqBefore = GetClipboardSequenceNumber()
      ' 이 창을 비켜 줘야 아래에 있는 화면을 찍을 수 있다
      Me.WindowState = FormWindowState.Minimized
      ' ms-screenclip: 으로 윈도우 캡처도구를 띄운다
      Process.Start(New ProcessStartInfo("ms-screenclip:") With {.UseShellExecute = True})
      ' Gives up after 90 s; at 400 ms per tick that is about 225 polls.
      _capDeadline = Date.Now.AddSeconds(90)
      ' One timer is created lazily and reused, so repeated captures do not attach extra Tick
      ' handlers.
      If _capTimer Is Nothing Then
        _capTimer = New Timer With {.Interval = 400}
        AddHandler _capTimer.Tick, AddressOf CapTimer_Tick
      End If
      _capTimer.Start()
    Catch
      ' If the launch fails, the window is restored.
      Me.WindowState = FormWindowState.Normal
    End Try
  End Sub
  Private Sub CapTimer_Tick(sender As Object, e As EventArgs)
    Try
      ' On timeout the window comes back without inserting anything.
      If Date.Now > _capDeadline Then
        _capTimer.Stop()
        Me.WindowState = FormWindowState.Normal
        Exit Sub
      End If
      ' 클립보드에 새 그림이 들어왔을 때(캡처 완료)만 창을 돌려 붙인다
      If GetClipboardSequenceNumber() = _capSeqBefore Then Exit Sub
      ' A clipboard change without an image, such as copied text, keeps the timer polling until
      ' the deadline.
      If Not Clipboard.ContainsImage() Then Exit Sub
      _capTimer.Stop()
      Me.WindowState = FormWindowState.Normal
      Me.Activate()
      txtBody.Focus()
      ' The image is inserted at the end of the body through 그림넣기.
      Dim img = Clipboard.GetImage()
      If img IsNot Nothing Then 그림넣기(img)
    Catch
      Try : _capTimer.Stop() : Me.WindowState = FormWindowState.Normal : Catch : End Try
    End Try
  End Sub
#End Region

#Region " [툴] 그림 첨부 흐름 자동검증(EASYEDU_ERRIMGTEST=...) 후 종료 "
  ' 검증 전용: 글과 그림을 본문에 넣고, 추출한 글과 그림 크기를 errimgtest.log에 남기고 창을 닫는다.
  Private Sub ErrorReportForm_ImgTest(sender As Object, e As EventArgs) Handles MyBase.Shown
    ' Each verification handler runs only when its environment variable holds a
    ' semicolon-separated file list; otherwise the form behaves normally.
    Dim files = Environment.GetEnvironmentVariable("EASYEDU_ERRIMGTEST")
    If String.IsNullOrEmpty(files) Then Exit Sub
    Dim outPath = IO.Path.Combine(AppContext.BaseDirectory, "errimgtest.log")
    Try
      txtBody.Document.AppendText("글머리 ")
      Dim 번호 = 0
      ' Non-existent paths are skipped and do not advance the numbering.
      For Each f In files.Split(";"c)
        If Not IO.File.Exists(f) Then Continue For
        번호 += 1
        그림넣기(Image.FromFile(f))
        txtBody.Document.AppendText(" 글" & 번호 & " ")
      Next

      ' The log records the extracted text and the byte size of each PNG so text and picture order
      ' can be checked; the form closes either way.
      Dim 추출 = 문서추출()
      Dim 글 As String = 추출.Item1
      Dim 사진들 = 추출.Item2

      Dim L As New StringBuilder()
      L.AppendLine("text=[" & 글 & "]")
      L.AppendLine("imgs=" & 사진들.Count)
      For i As Integer = 0 To 사진들.Count - 1
        L.AppendLine("img" & (i + 1) & " bytes=" & 사진들(i).Length)
      Next
      IO.File.WriteAllText(outPath, L.ToString())
    Catch ex As Exception
      IO.File.WriteAllText(outPath, "예외: " & ex.ToString())
    End Try
    Me.Close()
  End Sub

  ' 그림 실제 전송 검증(EASYEDU_ERRIMGSEND=파일들): 글+사진을 본문에 붙여
  ' 본사로 실제 전송. 전송이 끝나면 창이 닫힌다.
  Private Sub ErrorReportForm_ImgSend(sender As Object, e As EventArgs) Handles MyBase.Shown
    Dim files = Environment.GetEnvironmentVariable("EASYEDU_ERRIMGSEND")
    If String.IsNullOrEmpty(files) Then Exit Sub
    Try
      txtBody.Document.AppendText("[이미지 전송 검증] ")
      Dim 번호 = 0
      For Each f In files.Split(";"c)
        If Not IO.File.Exists(f) Then Continue For
        번호 += 1
        그림넣기(Image.FromFile(f))
        txtBody.Document.AppendText(" 사진" & 번호 & " ")
      Next
      ' Forces the error category and calls the normal send path with Nothing arguments, which
      ' btnSend_Click does not read.
      rbErr.Checked = True
      btnSend_Click(Nothing, Nothing) ' 실제 전송 -> 완료 후 SendDone에서 Close
    Catch ex As Exception
      Try : IO.File.WriteAllText(IO.Path.Combine(AppContext.BaseDirectory, "errimgsend.log"), "예외: " & ex.ToString()) : Catch : End Try
    End Try
  End Sub

  ' 파일 첨부 실제 전송 검증(EASYEDU_ATTACHSEND=파일들): 첨부 목록에 넣고 본사로 실제 전송.
  Private Sub ErrorReportForm_AttachSend(sender As Object, e As EventArgs) Handles MyBase.Shown
    Dim files = Environment.GetEnvironmentVariable("EASYEDU_ATTACHSEND")
    If String.IsNullOrEmpty(files) Then Exit Sub
    Try
      txtBody.Document.AppendText("[첨부 검증] 파일 첨부 시험")
      For Each f In files.Split(";"c)
        ' Adds the files directly, without the size and duplicate checks in btnAttach_Click.
        If IO.File.Exists(f) Then _첨부파일들.Add(f)
      Next
      첨부목록갱신()
      rbErr.Checked = True
      btnSend_Click(Nothing, Nothing) ' 실제 전송 -> 완료 후 SendDone에서 Close
    Catch ex As Exception
      Try : IO.File.WriteAllText(IO.Path.Combine(AppContext.BaseDirectory, "attachsend.log"), ex.ToString()) : Catch : End Try
    End Try
  End Sub
#End Region

  Private Sub lnkMyReports_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkMyReports.LinkClicked
    ' '내가 보낸 보고' 목록을 연다
    Try
      Using 폼 As New MyReportsForm()
        폼.ShowDialog(Me)
      End Using
    Catch
    End Try
  End Sub

  Private Sub lnkHomepage_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkHomepage.LinkClicked
    ' 홈페이지 글쓰기에 학년/반 미리 입력
    Try
      ' Grade and class are added only when a grade of at least 1 is set, and class is raised to
      ' at least 1.
      Dim url As String = "http://qna-site.example/bbs/write.php?bo_table=qna" &
                          "&sca=" & Uri.EscapeDataString("이지에듀")
      If AppSettings.gHaknyun >= 1 Then
        url &= "&wr_year=" & AppSettings.gHaknyun &
               "&wr_class=" & Math.Max(1, AppSettings.gBan)
      End If
      Process.Start(New ProcessStartInfo(url) With {.UseShellExecute = True})
    Catch
    End Try
  End Sub

  ''' <summary>
  ''' Releases the screenshot bitmap, then stops and disposes the capture timer so no Tick fires
  ''' after the form closes.
  ''' </summary>
  Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
    MyBase.OnFormClosed(e)
    Try
      If _shot IsNot Nothing Then _shot.Dispose()
      If _capTimer IsNot Nothing Then
        _capTimer.Stop()
        RemoveHandler _capTimer.Tick, AddressOf CapTimer_Tick
        _capTimer.Dispose()
        _capTimer = Nothing
      End If
    Catch
    End Try
  End Sub

End Class
End Namespace
