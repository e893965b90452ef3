' Runs the output hub's extra buttons, its two preview timers and the bundle flow. The bundle
' dialog lists the documents from lstDoc, with branch documents expanded into their children. A
' BundleContext holds the dialog, the checked list and a matching list of 문서, and its handlers
' take over once the dialog is shown. 묶어열기 renders each given document through 열기 and keeps only
' its tables using 표만떼기. SpreadHtmlBuilder joins those tables into one HTML page, which opens in
' an OutputPreviewForm, and skipped documents are reported with a reason.
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Modules

Namespace Forms
Partial Public Class OutputHubForm
    Inherits EduXtraForm

    ' ── 미리보기 크게 보기 (2층 미리보기 창 + 다듬기) ──

    ' 목록에서 다른 문서를 고르면 — 미리보기 창을 새로 띄우지 않고, 이 창 안의 미리보기를
    ' 곧장 다시 그려서 선택한 문서를 비춘다. 새로 고를 때마다 창이 깜빡이고 안의 다듬기
    ' (선택해서 위치 옮기기 등)가 되돌려지던 문제를 없앤다. (▶ 미리보기 단추는 계속 창을 띄운다)
    Private Sub _그리기타이머_Tick(sender As Object, e As EventArgs) Handles _그리기타이머.Tick
        Try
            ' Stopping first makes each timer start produce exactly one redraw; the request flag
            ' is cleared before drawing, and any failure is swallowed.
            _그리기타이머.Stop()
            _크게보기요청 = False
            미리보기그리기()
        Catch
        End Try
    End Sub

    Private Sub _준비타이머_Tick(sender As Object, e As EventArgs) Handles _준비타이머.Tick
        Try
            ' Acts only while the waiting label is shown; once 3 seconds have passed since _준비시작,
            ' every tick rewrites the same notice text.
            If _준비글 Is Nothing OrElse Not _준비글.Visible Then Return
            If (Date.Now - _준비시작).TotalSeconds >= 3 Then _
                _준비글.Text = "미리보기를 준비하고 있습니다…  (처음 한 번만 느립니다)"
        Catch
        End Try
    End Sub

    Private Sub btnAiForm_Click(sender As Object, e As EventArgs) Handles btnAiForm.Click
        Dim f As New AiFormForm()
        f.Show(Me)
    End Sub

    Private Sub btnFormBox_Click(sender As Object, e As EventArgs) Handles btnFormBox.Click
        Dim f As New FormBoxForm()
        f.Show(Me)
    End Sub

    Private Sub btnHwpAsm_Click(sender As Object, e As EventArgs) Handles btnHwpAsm.Click
        ' When Hangul output is not allowed, this returns with no message.
        If Not AppSettings.한글출력허용() Then Return
        ' 학년/반 명시 전달 → HwpAssembleForm 이 로그인 학급으로 초기화
        Dim g As Integer = If(AppSettings.gHaknyun >= 1 AndAlso AppSettings.gHaknyun <= 6, AppSettings.gHaknyun, 1)
        Dim b As Integer = If(AppSettings.gBan >= 1, AppSettings.gBan, 1)
        ' The semester is always passed as "1학기".
        Dim f As New HwpAssembleForm(g, b, "1학기")
        f.Show(Me)
    End Sub

    ' 갈래 문서(평가 계획 등)는 그 안의 세부 문서까지 목록에 펼쳐서, 골라 묶을 수 있게 한다.
    Private Sub btnBundle_Click(sender As Object, e As EventArgs) Handles btnBundle.Click
        ' The context carries the hub, dialog, check list and documents so that its click handlers
        ' can reach them while the dialog runs.
        Dim ctx As New BundleContext(Nothing)
        ctx.Hub = Me
        ctx.OwnerForm = New Form() With {
            .Text = "여러 개 묶어 뽑기",
            .FormBorderStyle = FormBorderStyle.FixedDialog,
            .StartPosition = FormStartPosition.CenterParent,
            .MinimizeBox = False,
            .MaximizeBox = False,
            .ClientSize = New Size(420, 520),
            .Font = New Font("맑은 고딕", 9.75F),
            .BackColor = Color.White
        }

        Dim setupPanel As Label
        setupPanel = New Label() With {
            .Text = "묶어서 한 문서로 낼 것들을 고르십시오.",
            .Dock = DockStyle.Top,
            .Height = 40,
            .Font = New Font("맑은 고딕", 10.0F),
            .ForeColor = Color.FromArgb(60, 80, 100),
            .Padding = New Padding(14, 12, 0, 0)
        }
        ctx.ItemList = New CheckedListBox() With {
            .Dock = DockStyle.Fill,
            .Font = New Font("맑은 고딕", 10.5F),
            .CheckOnClick = True,
            .IntegralHeight = False,
            .BorderStyle = BorderStyle.None
        }
        ' DocList is filled in step with ItemList.Items, so check-list entry i is DocList(i); both
        ' lists must be added to together.
        ctx.DocList = New List(Of 문서)
        For Each item As Object In lstDoc.Items
            Dim d As 문서 = TryCast(item, 문서)
            ' Entries that are not 문서 and group-header entries (묶음머리) never appear in the list.
            If d Is Nothing OrElse d.묶음머리 Then Continue For
            ' A document with sub-documents adds only its children, labelled "parent · child"; the
            ' parent itself cannot be picked.
            If d.갈래문서 IsNot Nothing AndAlso d.갈래문서.Count > 0 Then
                For Each sub_ As 문서 In d.갈래문서
                    ctx.DocList.Add(sub_)
                    ctx.ItemList.Items.Add(d.Name & " · " & sub_.Name)
                Next
            Else
                ctx.DocList.Add(d)
                ctx.ItemList.Items.Add(d.Name)
            End If
        Next

        Dim setupBottom As New Panel() With {
            .Dock = DockStyle.Bottom,
            .Height = 56,
            .BackColor = Color.FromArgb(238, 243, 248)
        }
        Dim btnGo As New Button() With {
            .Text = "묶어 뽑기",
            .Size = New Size(120, 34),
            .Location = New Point(168, 11),
            .FlatStyle = FlatStyle.Flat,
            .BackColor = Color.FromArgb(36, 82, 145),
            .ForeColor = Color.White,
            .Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold),
            .TextAlign = ContentAlignment.MiddleCenter
        }
        Dim btnCancel As New Button() With {
            .Text = "닫기",
            .Size = New Size(90, 34),
            .Location = New Point(296, 11),
            .FlatStyle = FlatStyle.Flat,
            .BackColor = Color.FromArgb(232, 238, 243),
            .ForeColor = Color.FromArgb(44, 58, 73),
            .Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold),
            .TextAlign = ContentAlignment.MiddleCenter
        }
        btnGo.FlatAppearance.BorderSize = 0
        btnCancel.FlatAppearance.BorderSize = 0
        setupBottom.Controls.Add(btnGo)
        setupBottom.Controls.Add(btnCancel)
        ' The Fill list is added before the two docked panels, so it is laid out last and takes
        ' only the space between the top label and the bottom bar.
        ctx.OwnerForm.Controls.Add(ctx.ItemList)
        ctx.OwnerForm.Controls.Add(setupBottom)
        ctx.OwnerForm.Controls.Add(setupPanel)
        '   닫기
        AddHandler btnCancel.Click, AddressOf ctx.OnCloseClick
        '   묶어 뽑기
        AddHandler btnGo.Click, AddressOf ctx.OnConfirmClick
        ' This blocks until the dialog closes; a form shown with ShowDialog is not disposed on
        ' close, so it is disposed here.
        ctx.OwnerForm.ShowDialog(Me)
        ctx.OwnerForm.Dispose()
    End Sub

    ' 체크해서 모인 문서들을 한 문서로 묶어, 창 하나의 쪽수 매기기 미리보기로 연다.
    Private Sub 묶어열기(체크 As List(Of 문서))
        Dim 묶을거리 As New List(Of Tuple(Of String, String))
        Dim 빠진 As New List(Of String)
        For Each d As 문서 In 체크
            ' The "haksa" document is always skipped and listed as opening on its own screen.
            If d.Code = "haksa" Then
                ' 학사 일정은 이미 달력 모양 화면으로 펼쳐져 있어 본문 안에 넣을 수 없다 → 묶음에서 뺀다.
                빠진.Add(d.Name & "(따로 열리는 화면)")
                Continue For
            End If
            ' 표가 있어야 묶을 수 있는 문서(시간표·자리 배치 등)는 표 조각을 잘라 낸다.
            Dim path As String = ""
            ' Uses the hub's current grade, class, semester, subject, form and options; an
            ' exception leaves path empty, so the document counts as having no data.
            Try : path = 열기(d.Code, 고른학년(), 고른반(), 고른학기(), 고른과목코드(), 고른양식(), Nothing, 현재옵션(), Nothing, "") : Catch : End Try
            ' A result is accepted if it is an existing file or if it contains "<", in which case
            ' the string itself is treated as HTML.
            If path = "" OrElse Not (IO.File.Exists(path) OrElse path.Contains("<")) Then
                빠진.Add(d.Name & "(자료 없음)") : Continue For
            End If
            Dim 그림 As String = 표만떼기(If(IO.File.Exists(path), IO.File.ReadAllText(path), path))
            If 그림 = "" Then
                빠진.Add(d.Name & "(표 없음)") : Continue For
            End If
            묶을거리.Add(Tuple.Create(d.Name, 그림))
        Next
        ' If nothing can be bundled, the reasons are shown and no preview opens.
        If 묶을거리.Count = 0 Then
            EduMsg.Show(Me, "묶을 자료가 없습니다." & vbCrLf & String.Join(vbCrLf, 빠진), "출력") : Return
        End If

        Dim dst As String = IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp", "출력_묶음.html")
        Dim html As String = DevExpress.WindowsMailClient.Win.Modules.Output.SpreadHtmlBuilder.BuildManyFromFragments(
            묶을거리, 고른학년() & "학년 " & 고른반() & "반 출력 묶음",
            AppSettings.gSchool & "   ·   " & AppSettings.gYear & "학년도   ·   " & 고른학기() & "   ·   " & 묶을거리.Count & "가지", dst, "")
        ' An empty build result ends the method without any message.
        If html = "" Then Return

        Dim pv As New OutputPreviewForm()
        pv.Setup(고른학년() & "학년 " & 고른반() & "반 출력 묶음 (" & 묶을거리.Count & "가지)", html, "")
        ' The preview is tagged as "curri" with the current grade and class.
        pv.DocKind = "curri"
        pv.DocGrade = 고른학년()
        pv.DocBan = 고른반()
        pv.Show(Me)
        '   빠진 문서가 있으면 그 사실을 알려준다
        If 빠진.Count > 0 Then EduMsg.Show(Me, "이것들은 묶음에서 빠졌습니다." & vbCrLf & String.Join(vbCrLf, 빠진), "출력")
    End Sub

    Private Shared Function 표만떼기(html As String) As String
        Try
            Dim sb As New System.Text.StringBuilder()
            Dim i As Integer = 0
            Do
                ' Collects every "<table" … "</table>" span, case-insensitively; 8 is the length
                ' of "</table>". For "x<table>a</table>y", a=1 and b=9, giving Substring(1, 16) =
                ' "<table>a</table>".
                Dim a As Integer = html.IndexOf("<table", i, StringComparison.OrdinalIgnoreCase)
                If a < 0 Then Exit Do
                Dim b As Integer = html.IndexOf("</table>", a, StringComparison.OrdinalIgnoreCase)
                ' A table with no closing tag ends the scan; the tables found before it are kept.
                If b < 0 Then Exit Do
                sb.AppendLine(html.Substring(a, b - a + 8))
                i = b + 8
            Loop
            Return sb.ToString()
        Catch
        End Try
        ' Any exception yields "", which the caller reports as having no table.
        Return ""
    End Function

End Class
End Namespace
