Imports System.Drawing.Drawing2D
Imports DevExpress.WindowsMailClient.Win.Utils
Imports Microsoft.Win32

Namespace Forms
Partial Public Class HaksaMenuForm
    Inherits EduXtraForm

    Public Sub New()

        InitializeComponent()
        ' Must run before CenterMenuGrid, which counts only visible buttons and depends on the
        ' tile sizes and btnTuk's double width set here.
        StyleMenuButtons()   ' VB6 원본 버튼 스타일(색·외곽선+모양)

        '1. 메뉴 순서 적용 (메뉴 그리기 전 우선 실행)
        LoadMenuOrder()

        '2. 작업창 크기가 변하면(최대화 등) 다시 계산
        AddHandler flpMenu.Resize, Sub() CenterMenuGrid()

        '3. 초기 로딩 시 1회 계산
        CenterMenuGrid()
    End Sub

    ' 보이는 버튼 수와 작업창 크기에 맞춰 메뉴 격자를 가운데로 모은다
    Private Sub CenterMenuGrid()
        ' Any exception leaves the previous padding unchanged.
        Try
            Dim cnt As Integer = 0
            For Each ctrl As Control In flpMenu.Controls
                If TypeOf ctrl Is Button AndAlso ctrl.Visible Then cnt += 1
            Next
            ' Adds one cell for btnTuk, which is 466 wide and fills two 241-px cells, so the row
            ' count matches the real tiles.
            cnt += 1
            ' Each cell is the 225x75 tile plus its 8-px margin on both sides: 225+16=241 and
            ' 75+16=91.
            Dim cellW As Integer = 241
            Dim cellH As Integer = 91
            ' 48 is the default left and right padding (24+24). Columns are held to 1..4. Example:
            ' a width of 772 gives 724\241 = 3 columns.
            Dim cols As Integer = Math.Max(1, Math.Min(4, (flpMenu.Width - 48) \ cellW))
            Dim rows As Integer = CInt(Math.Ceiling(cnt / cols))
            Dim gridW As Integer = cols * cellW
            Dim gridH As Integer = rows * cellH + 24
            Dim padLeft As Integer = Math.Max(24, (flpMenu.Width - gridW) \ 2)
            ' Top padding stays between 20 and 40 however tall the panel is.
            Dim padTop As Integer = Math.Min(40, Math.Max(20, (flpMenu.Height - gridH) \ 2))
            flpMenu.Padding = New Padding(padLeft, padTop, 8, 8)
        Catch
        End Try
    End Sub

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        MyBase.OnShown(e)
        Try
            ' Always opens unmaximised; ChildClosed forces the same state when the menu comes
            ' back.
            Me.WindowState = FormWindowState.Normal
        Catch
        End Try

        ' 검증 모드(환경변수): 학년초 창들을 하나씩 열어 보며 떠 있는 창 수를 센다.
        ' 결과는 실행폴더\wincheck2.log
        If System.Environment.GetEnvironmentVariable("EASYEDU_WINCHECK2") = "1" Then
            ' Deferred through the message queue so Shown finishes and the menu is on screen
            ' before the check starts opening windows.
            Me.BeginInvoke(New MethodInvoker(AddressOf 창수검증))
        End If
    End Sub

    ' =========================================================================
    '  창수 검증 전용: 학년초 창이 한 번에 하나만 떠 있는지 확인한다
    ' =========================================================================
    Private Sub 창수검증()
        Dim sb As New System.Text.StringBuilder
        Dim 어긋남 As Integer = 0

        sb.AppendLine("== 학년초 설정 = 한 번에 하나 검증 ==")
        sb.AppendLine("차례로 열어 보며 그때그때 떠 있는 학년초 창을 적는다.")
        sb.AppendLine("")

        ' 검증할 메뉴들 (이름 → 여는 창)
        Dim 열기 As New List(Of Tuple(Of String, Func(Of Form)))
        열기.Add(Tuple.Create(Of String, Func(Of Form))("학사일정", Function() New HaksaForm()))
        열기.Add(Tuple.Create(Of String, Func(Of Form))("공휴일", Function() New GonghyuForm()))
        열기.Add(Tuple.Create(Of String, Func(Of Form))("시간배당", Function() New SiganpyoAdjustForm()))
        열기.Add(Tuple.Create(Of String, Func(Of Form))("관련영역", Function() New RelatedAreaForm()))
        열기.Add(Tuple.Create(Of String, Func(Of Form))("학교전체행사", Function() New HangsaAllForm()))
        열기.Add(Tuple.Create(Of String, Func(Of Form))("학년약속", Function() New GradePromiseForm()))
        열기.Add(Tuple.Create(Of String, Func(Of Form))("업무부서", Function() New DeptInputForm()))
        열기.Add(Tuple.Create(Of String, Func(Of Form))("검인정", Function() New TextbookSelectForm()))

        ' Each entry goes through OpenChild, the same path the tiles use.
        For Each 메뉴 As Tuple(Of String, Func(Of Form)) In 열기
            Try
                OpenChild(메뉴.Item2)   ' 새 창을 연다
            Catch ex As Exception
                sb.AppendLine("[" & 메뉴.Item1 & "] 열기 실패: " & ex.Message)
                어긋남 += 1
                Continue For
            End Try

            ' 연 창이 뜰 시간을 조금 주고, 프로그램에 열린 창을 센다
            Dim i As Integer
            ' 71 passes of 60 ms, about 4.3 seconds. DoEvents lets the new window show and any
            ' queued close of the old one run.
            For i = 0 To 70  ' 약 4초
                Application.DoEvents()
                System.Threading.Thread.Sleep(60)
            Next
            ' OpenForms is copied first so the count and the listing below come from the same
            ' moment.
            Dim 연창들 As New List(Of Form)
            Dim 떠있는연창들 As New List(Of Form)
            For Each f As Form In Application.OpenForms
                연창들.Add(f)
            Next
            For Each f As Form In 연창들
                ' Disposed or hidden forms do not count, including the menu that OpenChild hides.
                If f Is Nothing OrElse f.IsDisposed OrElse Not f.Visible Then Continue For
                If 창관리.갈래알아내기(f.GetType()) = 창관리.갈래.학년초설정 Then
                    떠있는연창들.Add(f)
                End If
            Next

            sb.AppendLine("▶ 연 것: " & 메뉴.Item1)
            sb.AppendLine("   [열린 창 전부 " & 연창들.Count & "]")
            For Each f As Form In 연창들
                If f Is Nothing Then Continue For
                sb.AppendLine("       - " & f.GetType().Name _
                              & " 보임=" & (Not f.IsDisposed AndAlso f.Visible) _
                              & " 버려짐=" & f.IsDisposed _
                              & " 갈래=" & 창관리.갈래알아내기(f.GetType()).ToString())
            Next
            sb.AppendLine("   떠 있는 학년초 창 " & 떠있는연창들.Count & "개")
            For Each 창 As Form In 떠있는연창들
                sb.AppendLine("     · " & 창.GetType().Name)
            Next

            ' Only exactly one visible window passes. Both zero and more than one add to the
            ' mismatch count.
            If 떠있는연창들.Count > 1 Then
                sb.AppendLine("   [✗] 하나를 넘었다 — 규칙 어긋남")
                어긋남 += 1
            ElseIf 떠있는연창들.Count = 0 Then
                sb.AppendLine("   [✗] 아무 창도 안 떴다")
                어긋남 += 1
            Else
                sb.AppendLine("   [✓] 하나만")
            End If
            sb.AppendLine("")
        Next

        sb.AppendLine(If(어긋남 = 0, "*** 모두 통과 [✓]PASS ***", "*** 어긋남 " & 어긋남 & "건 [✗]FAIL ***"))

        Try
            ' The log goes to the program folder in UTF-8. A write failure is ignored.
            System.IO.File.WriteAllText(System.IO.Path.Combine(Application.StartupPath, "wincheck2.log"),
                                  sb.ToString(), System.Text.Encoding.UTF8)
        Catch ex As Exception
        End Try
        ' 검증이 끝나면 프로그램을 끝낸다
        Try
            ' The program always exits once the check finishes, whether it passed or failed.
            Application.Exit()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' 학년초 창을 연다: 기존 학년초 창을 치우고, 연 창이 닫히면 이 메뉴 창이 다시 앞으로 온다.
    ''' </summary>
    Private Sub OpenChild(ByVal factory As Func(Of Form))
        Try
            ' The window is built before anything else. If construction throws, the menu has not
            ' been hidden yet.
            Dim child As Form = factory()

            ' 창수 1 고정 — 자리비우기가 기존 학년초 창을 치운다.
            창관리.자리비우기(child.GetType())

            ' 연 창의 주인을 이 창의 주인으로 건다
            Try
                ' The child takes this menu's owner, not the menu itself, so hiding the menu does
                ' not hide the child.
                If Me.Owner IsNot Nothing Then child.Owner = Me.Owner
            Catch
            End Try

            ' 등록 → 연 창이 닫히면 이 창을 되살린다
            Program.TrackForm(child)
            ' Attached before Show so that a close at any point afterwards still brings the menu
            ' back.
            AddHandler child.FormClosed, AddressOf ChildClosed
            child.Show()                     ' 모달 아님
            창관리.등록(child)
            창관리.앞으로예약(child)
            child.BringToFront()             ' 즉시 앞
            child.Activate()                 ' 포커스
            ' Hidden last, so a failure in any earlier step leaves the menu visible.
            Me.Hide()                        ' 메뉴 창은 숨겨 둔다
        Catch ex As Exception
            Try
                Me.Show()   ' 실패하면 숨긴 메뉴 창을 되살려 빈 화면을 막는다
            Catch
            End Try
            EduMsg.Show("열 수 없습니다: " & ex.Message, "이지에듀", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' 연 창이 닫힌 뒤 — 메뉴 창(학년초 설정)이 다시 앞으로 온다.
    ''' </summary>
    Private Sub ChildClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        Try
            Dim closed As Form = TryCast(sender, Form)
            ' Detached so the closed form's handler list no longer holds this menu and the handler
            ' cannot run twice.
            If closed IsNot Nothing Then RemoveHandler closed.FormClosed, AddressOf ChildClosed
            ' A disposed menu cannot be shown again, so nothing is restored in that case.
            If Not Me.IsDisposed Then
                Me.Show()                     ' 숨긴 만큼 되살려 빈 화면을 막는다
                Me.WindowState = FormWindowState.Normal
                Me.BringToFront()
                Me.Activate()
            End If
        Catch
        End Try
    End Sub

    Private Sub OnHaksa(sender As Object, e As EventArgs) Handles btnHaksa.Click
        ' Mouse-up after a drag still raises Click; this swallows that one click.
        If ConsumeDragClick() Then Exit Sub   ' 드래그 직후 발생한 클릭은 무시
        OpenChild(Function() New HaksaForm())
    End Sub

    Private Sub OnGonghyu(sender As Object, e As EventArgs) Handles btnGonghyu.Click
        If ConsumeDragClick() Then Exit Sub   ' 드래그 직후 발생한 클릭은 무시
        OpenChild(Function() New GonghyuForm())
    End Sub

    ' 20260812_214039: 신입시간표 로직 신설에 따른 시간배당 메뉴 수정
    Private Sub OnSisu(sender As Object, e As EventArgs) Handles btnSisu.Click, btnJeondamSisu.Click
        ' Also handles btnJeondamSisu, so both tiles open the same window.
        If ConsumeDragClick() Then Exit Sub   ' 드래그 직후 발생한 클릭은 무시
        OpenChild(Function() New SiganpyoAdjustForm())
    End Sub

    Private Sub OnRelated(sender As Object, e As EventArgs) Handles btnRelated.Click
        If ConsumeDragClick() Then Exit Sub   ' 드래그 직후 발생한 클릭은 무시
        OpenChild(Function() New RelatedAreaForm())
    End Sub

    Private Sub OnSchoolHangsa(sender As Object, e As EventArgs) Handles btnSchoolHangsa.Click
        If ConsumeDragClick() Then Exit Sub   ' 드래그 직후 발생한 클릭은 무시
        OpenChild(Function() New HangsaAllForm())
    End Sub

    Private Sub OnBigyo(sender As Object, e As EventArgs) Handles btnBigyo.Click
        If ConsumeDragClick() Then Exit Sub   ' 드래그 직후 발생한 클릭은 무시
        OpenChild(Function() New BigyoHangsaForm())
    End Sub

    Private Sub OnYaksok(sender As Object, e As EventArgs) Handles btnYaksok.Click
        If ConsumeDragClick() Then Exit Sub   ' 드래그 직후 발생한 클릭은 무시
        OpenChild(Function() New GradePromiseForm())
    End Sub

    Private Sub OnSchoolClass(sender As Object, e As EventArgs) Handles btnSchoolClass.Click
        If ConsumeDragClick() Then Exit Sub   ' 드래그 직후 발생한 클릭은 무시
        OpenChild(Function() New SchoolClassForm())
    End Sub

    Private Sub OnShare(sender As Object, e As EventArgs) Handles btnShare.Click
        If ConsumeDragClick() Then Exit Sub   ' 드래그 직후 발생한 클릭은 무시
        OpenChild(Function() New SchoolShareForm())
    End Sub

    Private Sub OnTuk(sender As Object, e As EventArgs) Handles btnTuk.Click
        If ConsumeDragClick() Then Exit Sub   ' 드래그 직후 발생한 클릭은 무시
        OpenChild(Function() New TukMainForm())
    End Sub

    ' 예전 방식: 별도 특별실 프로그램 실행
    Private Sub LaunchTukExeLegacy()
        Dim exePath As String = System.IO.Path.Combine(Application.StartupPath, "Tukexe.exe")
        ' The file is checked first so a missing program gets a message. A failure in
        ' Process.Start is ignored.
        If System.IO.File.Exists(exePath) Then
            Try
                Process.Start(exePath)
            Catch
            End Try
        Else
            EduMsg.Show("특별실 프로그램(Tukexe.exe)을 찾을 수 없습니다.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub OnDept(sender As Object, e As EventArgs) Handles btnDept.Click
        If ConsumeDragClick() Then Exit Sub   ' 드래그 직후 발생한 클릭은 무시
        OpenChild(Function() New DeptInputForm())
    End Sub

    Private Sub OnTextbook(sender As Object, e As EventArgs) Handles btnTextbook.Click
        If ConsumeDragClick() Then Exit Sub   ' 드래그 직후 발생한 클릭은 무시
        OpenChild(Function() New TextbookSelectForm())
    End Sub

    Private Sub OnClose(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

#Region "DragReorder"
    ' =========================================================================
    '  드래그 재정렬 (flpMenu 버튼 순서 변경 + 영속화)
    ' =========================================================================
    Private dragBtn As Button = Nothing
    Private dragStart As Point
    Private dragMoved As Boolean
    Private suppressClick As Boolean
    Private Const 기본순서버전 As String = "20260810"

    Private Sub MenuDragDown(sender As Object, e As MouseEventArgs)
        ' Only the left button starts a drag. dragStart is in the button's own coordinates.
        If e.Button <> MouseButtons.Left Then Return
        dragBtn = TryCast(sender, Button)
        dragStart = e.Location
        dragMoved = False
    End Sub

    Private Sub MenuDragMove(sender As Object, e As MouseEventArgs)
        Dim btn As Button = TryCast(sender, Button)
        If dragBtn Is Nothing OrElse btn IsNot dragBtn Then Return
        If e.Button <> MouseButtons.Left Then Return

        If Not dragMoved Then
            ' Movement under 8 px on both axes is still treated as a click.
            If Math.Abs(e.X - dragStart.X) < 8 AndAlso Math.Abs(e.Y - dragStart.Y) < 8 Then Return
            dragMoved = True
            ' The button raises the click that ends the drag before MouseUp, so it is skipped from here.
            suppressClick = True
            btn.Cursor = Cursors.SizeAll
        End If

        ' The mouse point is converted from button coordinates to flpMenu coordinates through
        ' screen coordinates.
        Dim pt As Point = flpMenu.PointToClient(btn.PointToScreen(e.Location))
        Dim target As Control = flpMenu.GetChildAtPoint(pt)
        If target IsNot Nothing AndAlso target IsNot btn AndAlso TypeOf target Is Button Then
            ' The dragged button takes the target's index, and the target and the buttons after it
            ' shift back one place.
            flpMenu.Controls.SetChildIndex(btn, flpMenu.Controls.GetChildIndex(target))
        End If
    End Sub

    Private Sub MenuDragUp(sender As Object, e As MouseEventArgs)
        Dim btn As Button = TryCast(sender, Button)
        If btn IsNot Nothing Then btn.Cursor = Cursors.Hand
        If dragMoved Then
            SaveMenuOrder()
        End If
        ' The drag's own click, if any, has come by now; the next click opens its window again.
        suppressClick = False
        dragBtn = Nothing
        dragMoved = False
    End Sub

    Private Function ConsumeDragClick() As Boolean
        If suppressClick Then
            suppressClick = False
            Return True
        End If
        Return False
    End Function

    Private Sub SaveMenuOrder()
        Try
            Dim sb As New List(Of String)
            For Each ctrl As Control In flpMenu.Controls
                ' Names of all buttons are saved, hidden ones included, joined with commas.
                If TypeOf ctrl Is Button Then sb.Add(ctrl.Name)
            Next
            ' CreateSubKey opens the key or creates it under the current user.
            Using key As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\EasyEdu\Main")
                key.SetValue("학사메뉴순서", String.Join(",", sb))
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The ten listed buttons go to indices 0..9 in this order. btnGonghyu, btnShare and btnJeondamSisu stay
    ''' after them. An order saved by SaveMenuOrder is then laid over it; buttons it does not name stay after.
    ''' </summary>
    Private Sub LoadMenuOrder()
        ' 기본 순서 적용
        Dim 기본순서() As Button = {btnHaksa, btnSisu, btnYaksok, btnSchoolClass, btnDept,
                                   btnRelated, btnSchoolHangsa, btnTuk, btnTextbook, btnBigyo}
        For i As Integer = 0 To 기본순서.Length - 1
            Try
                ' A failure on one button is skipped and the rest are still placed.
                flpMenu.Controls.SetChildIndex(기본순서(i), i)
            Catch
            End Try
        Next
        ' 저장된 순서 적용 (사용자가 끌어 옮긴 순서)
        Try
            Using key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\EasyEdu\Main")
                Dim saved As String = If(key Is Nothing, "", CStr(key.GetValue("학사메뉴순서", "")))
                Dim idx As Integer = 0
                For Each nm As String In saved.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                    Dim found() As Control = flpMenu.Controls.Find(nm, False)
                    If found.Length = 0 Then Continue For
                    flpMenu.Controls.SetChildIndex(found(0), idx)
                    idx += 1
                Next
            End Using
        Catch
        End Try
    End Sub
#End Region

#Region "ButtonStyle VB6"
    ' VB6 원본 버튼 스타일: 색 + 외곽선 + 모양 마커 (Designer.vb 건드리지 않고
    ' 런타임으로 입힌다). 카테고리 색:
    '   학사일정 (214,234,248) / 공휴일 (250,219,216) / 시간배당 (252,243,207)
    '   / 관련영역 (250,229,211) / 학교전체행사 (214,234,248) / 학년약속 (232,218,239)
    '   / 업무부서 (214,234,248) / 검인정 (229,232,232) / 특별실설정 (213,245,227)
    Private Sub StyleMenuButtons()
        ' 전담·담임 주당시간배당(btnJeondamSisu), 공유하기(btnShare), 시간배당 기본설정(btnYaksok)은 숨긴다
        btnJeondamSisu.Visible = False
        ' These must be hidden before CenterMenuGrid runs, because it counts visible buttons.
        btnShare.Visible = False
        btnYaksok.Visible = False

        Dim menuBtns() As Button = {btnHaksa, btnGonghyu, btnSisu, btnRelated, btnSchoolHangsa,
                                    btnBigyo, btnSchoolClass, btnShare, btnTuk, btnDept, btnTextbook, btnYaksok}
        For Each b As Button In menuBtns
            b.Size = New Size(225, 75)
            b.Margin = New Padding(8, 8, 8, 8)
            b.FlatStyle = FlatStyle.Flat
            b.FlatAppearance.BorderSize = 1
            b.Font = New Font("맑은 고딕", 10.5!, FontStyle.Bold)
            b.ForeColor = Color.FromArgb(40, 55, 75)
            b.TextAlign = ContentAlignment.MiddleCenter
            ' The 34-px left column holds the marker. PaintShapeGlyph uses the same 34.
            b.Padding = New Padding(34, 0, 0, 0)   ' 마커 자리 확보(왼쪽)
            b.Cursor = Cursors.Hand

            ' 글자 폭이 버튼 안에 들어가도록 폰트를 필요 시 줄인다
            '   사용 가능 글자 폭 = 버튼 폭 - 왼쪽 패딩(마커 칸) - 우측 여백
            '   폭이 안 맞으면 0.5pt씩 줄여 맞추고, 8pt에서 멈춘다
            Try
                ' Example: 225 - 34 - 12 = 179 px for the text.
                Dim avail As Integer = b.Width - b.Padding.Left - 12
                Dim f As Single = 10.5!
                ' Shrinks by 0.5 pt at most five times, from 10.5 down to 8.
                Do While f > 8.0!
                    Using mf As New Font("맑은 고딕", f, FontStyle.Bold)
                        If TextRenderer.MeasureText(b.Text, mf).Width <= avail Then Exit Do
                    End Using
                    f = f - 0.5!
                Loop
                ' The font is replaced only when it had to shrink.
                If f < 10.5! Then b.Font = New Font("맑은 고딕", f, FontStyle.Bold)
            Catch
            End Try

            Dim bg As Color
            Dim glyph As Color
            Dim shape As String
            ' Colours and shape are chosen by the button instance, not its text or name.
            Vb6Style(b, bg, glyph, shape)
            b.BackColor = bg
            ' 외곽선: 배경색에서 약간 어둡게(같은 색상 계열로 일관성)
            b.FlatAppearance.BorderColor = Mix(bg, Color.Black, 0.15)
            ' The border is 15% and the hover colour 6% toward black. Example: (214,234,248) gives
            ' a border of (182,199,211).
            b.FlatAppearance.MouseOverBackColor = Mix(bg, Color.Black, 0.06)
            ' 마커 모양+색은 Paint에서 그린다
            b.Tag = shape & "|" & glyph.ToArgb()
            ' PaintShapeGlyph parses Tag as "shape|ARGB". Any other Tag content changes or removes
            ' the marker.
            AddHandler b.Paint, AddressOf PaintShapeGlyph
            ' 끌어서 순서 바꾸기
            AddHandler b.MouseDown, AddressOf MenuDragDown
            AddHandler b.MouseMove, AddressOf MenuDragMove
            AddHandler b.MouseUp, AddressOf MenuDragUp
        Next

        ' ⑦ 특별실 설정: 두 칸 폭 + 아래 절차 안내문 자리
        btnTuk.Size = New Size(466, 75)
        ' 466 = two tiles plus the 16-px gap between them. The bottom 20 px hold the steps line.
        btnTuk.Padding = New Padding(34, 0, 0, 20)   ' 아래줄(20) 만큼 비워 안내문 자리 확보
        ' Set after the loop, so it replaces any size the loop chose for this tile.
        btnTuk.Font = New Font("맑은 고딕", 12.0!, FontStyle.Bold)

    End Sub

    '''<summary>VB6 원본 Case 기준 배경색/마커색/모양 매핑</summary>
    Private Sub Vb6Style(ByVal b As Button, ByRef bg As Color, ByRef glyph As Color, ByRef shape As String)
        Dim cat학사 = Color.FromArgb(214, 234, 248)   '학사일정·학교전체행사·업무부서·전체학반
        Dim gBlue = Color.FromArgb(52, 152, 219)
        Dim cat특 = Color.FromArgb(213, 245, 227)     '특별실설정·전담
        Dim gGreen = Color.FromArgb(39, 174, 96)

        ' Cases are tested in order, and the first button that matches by reference wins.
        Select Case True
            Case b Is btnHaksa : bg = cat학사 : glyph = gBlue : shape = "sq"    ' ① 학사일정 수립
            Case b Is btnGonghyu : bg = Color.FromArgb(250, 219, 216) : glyph = Color.FromArgb(231, 76, 60) : shape = "ci"    ' 공휴일 등록
            Case b Is btnSisu : bg = Color.FromArgb(252, 243, 207) : glyph = Color.FromArgb(212, 172, 13) : shape = "tr"    ' ② 교육과정 시간배당
            Case b Is btnRelated : bg = Color.FromArgb(250, 229, 211) : glyph = Color.FromArgb(230, 126, 34) : shape = "st"    ' ⑤ 관련영역 편성
            Case b Is btnSchoolHangsa : bg = cat학사 : glyph = gBlue : shape = "di"    ' ⑥ 학교전체행사
            Case b Is btnBigyo : bg = Color.FromArgb(209, 242, 235) : glyph = Color.FromArgb(22, 160, 133) : shape = "ci"    ' ⑨ 비교과 수업현황
            Case b Is btnSchoolClass : bg = cat학사 : glyph = gBlue : shape = "sq"    ' ③ 전체학반/전담/비교과 편성
            Case b Is btnShare : bg = Color.FromArgb(232, 218, 239) : glyph = Color.FromArgb(142, 68, 173) : shape = "st"    ' 학교 전체 공유
            Case b Is btnJeondamSisu : bg = cat특 : glyph = gGreen : shape = "oc"    ' 전담·담임 주당시간배당
            Case b Is btnTuk : bg = cat특 : glyph = gGreen : shape = "oc"    ' ⑦ 특별실/전담/비교과 설정
            Case b Is btnDept : bg = cat학사 : glyph = gBlue : shape = "di"    ' ④ 업무부서 설정
            Case b Is btnTextbook : bg = Color.FromArgb(229, 232, 232) : glyph = Color.FromArgb(86, 101, 115) : shape = "ci"    ' ⑧ 검인정 선택
            Case b Is btnYaksok : bg = Color.FromArgb(232, 218, 239) : glyph = Color.FromArgb(142, 68, 173) : shape = "st"    ' 학년약속
            Case Else
                ' An empty shape makes PaintShapeGlyph draw no marker.
                bg = Color.White : glyph = Color.Gray : shape = ""
        End Select
    End Sub

    Private Function Mix(ByVal a As Color, ByVal b As Color, ByVal t As Double) As Color
        ' Channels are widened to Integer before subtracting; subtracting the Byte values directly
        ' would overflow whenever b is below a. The result is a*(1-t) + b*t, clamped to 0..255.
        Dim r As Integer = CInt(a.R + (CInt(b.R) - CInt(a.R)) * t)
        Dim g As Integer = CInt(a.G + (CInt(b.G) - CInt(a.G)) * t)
        Dim bl As Integer = CInt(a.B + (CInt(b.B) - CInt(a.B)) * t)
        Return Color.FromArgb(Math.Max(0, Math.Min(255, r)),
                              Math.Max(0, Math.Min(255, g)),
                              Math.Max(0, Math.Min(255, bl)))
    End Function

    ''' <summary>
    ''' 버튼 글자 왼쪽에 모양 마커를 그린다.
    ''' ⑦ 특별실 설정 버튼에는 아래쪽에 절차 안내문도 그린다.
    ''' </summary>
    Private Sub PaintShapeGlyph(ByVal sender As Object, ByVal e As PaintEventArgs)
        Dim b = TryCast(sender, Button)
        ' A button without a Tag gets no marker and no steps line.
        If b Is Nothing OrElse b.Tag Is Nothing Then Return

        ' 안내문 그리기 — ⑦ 특별실 설정 버튼의 아래 영역(Padding에서 확보한 하단줄)
        If b Is btnTuk Then
            Using f As New Font("맑은 고딕", 9.0!)
                Dim steps As String = "특별실 등록  →  전담 배당  →  전담시간표  →  특별실 배정  →  비교과"
                Dim flags As TextFormatFlags = TextFormatFlags.NoPrefix Or TextFormatFlags.SingleLine Or
                                                TextFormatFlags.NoPadding
                ' Measured with the same flags used to draw, so the rectangle matches the drawn
                ' text.
                Dim sz As Size = TextRenderer.MeasureText(e.Graphics, steps, f,
                                                           New Size(Integer.MaxValue, Integer.MaxValue), flags)
                ' 버튼 아래쪽에서 가운데 정렬
                Dim sr As New Rectangle((b.Width - sz.Width) \ 2, b.Height - sz.Height - 5, sz.Width, sz.Height)
                TextRenderer.DrawText(e.Graphics, steps, f, sr, Color.FromArgb(90, 120, 100), flags)
            End Using
        End If

        Dim parts() As String = b.Tag.ToString().Split("|"c)
        ' btnTuk's steps line is already drawn before this check.
        If parts.Length < 2 OrElse parts(0) = "" Then Return
        Dim shape As String = parts(0)
        ' ToArgb values are often negative, and CInt parses them as they were written.
        Dim glyph As Color = Color.FromArgb(CInt(parts(1)))

        Dim g As Graphics = e.Graphics
        g.SmoothingMode = SmoothingMode.AntiAlias

        ' 마커 크기 24px, 가운데 정렬된 글자 시작점 왼쪽에 둔다
        Dim glyphSize As Integer = 24
        ' The text is centred in the width left after the 34-px column. Example: for txtW=150,
        ' textStart = 34+(191-150)\2 = 54, so x = 20.
        Dim txtW As Integer = TextRenderer.MeasureText(b.Text, b.Font).Width
        Dim textStart As Integer = 34 + Math.Max(0, (b.Width - 34 - txtW) \ 2)
        Dim x As Integer = Math.Max(8, textStart - 34)

        ' 마커 Y = 패딩을 뺀 영역의 세로 가운데
        Dim y As Integer = b.Padding.Top + (b.Height - b.Padding.Top - b.Padding.Bottom - glyphSize) \ 2

        ' y centres the marker between the top and bottom padding: 25 on a normal tile, 15 on
        ' btnTuk.
        Using br As New SolidBrush(glyph)
            Select Case shape
                Case "sq"   ' 정사각형 — 학사일정 수립
                    ' The square is 20 px, shifted down 2 px to sit level with the other shapes.
                    g.FillRectangle(br, x, y + 2, glyphSize - 4, glyphSize - 4)
                Case "ci"   ' 큰 원 — 공휴일/비교과 등
                    g.FillEllipse(br, x, y, glyphSize, glyphSize)
                Case "tr"   ' 삼각형 — 교육과정 시간배당
                    g.FillPolygon(br, New Point() {
                        New Point(x + glyphSize \ 2, y),
                        New Point(x + glyphSize, y + glyphSize - 2),
                        New Point(x, y + glyphSize - 2)
                    })
                Case "di"   ' 마름모 — 업무부서/학교전체행사
                    g.FillPolygon(br, New Point() {
                        New Point(x + glyphSize \ 2, y),
                        New Point(x + glyphSize, y + glyphSize \ 2),
                        New Point(x + glyphSize \ 2, y + glyphSize),
                        New Point(x, y + glyphSize \ 2)
                    })
                Case "oc"   ' 팔각형 — 전담 주당시간배당/특별실설정
                    ' The corner cut is 7 px on a 24-px marker.
                    Dim c As Integer = glyphSize * 30 \ 100
                    g.FillPolygon(br, New Point() {
                        New Point(x + c, y), New Point(x + glyphSize - c, y),
                        New Point(x + glyphSize, y + c), New Point(x + glyphSize, y + glyphSize - c),
                        New Point(x + glyphSize - c, y + glyphSize), New Point(x + c, y + glyphSize),
                        New Point(x, y + glyphSize - c), New Point(x, y + c)
                    })
                Case "st"   ' 큰 별 — 관련영역/공유/학년약속
                    Dim pts As New List(Of PointF)
                    Dim cx As Single = x + glyphSize / 2.0F, cy As Single = y + glyphSize / 2.0F
                    Dim outer As Single = glyphSize / 2.0F, inner As Single = glyphSize / 5.0F
                    For i As Integer = 0 To 9
                        ' Starts at the top (-90°) and steps 36°, alternating the 12-px outer and
                        ' 4.8-px inner radius.
                        Dim ang As Double = -Math.PI / 2 + i * Math.PI / 5
                        Dim r As Single = If(i Mod 2 = 0, outer, inner)
                        pts.Add(New PointF(cx + CSng(Math.Cos(ang) * r), cy + CSng(Math.Sin(ang) * r)))
                    Next
                    g.FillPolygon(br, pts.ToArray())
            End Select
        End Using

    End Sub
#End Region

End Class
End Namespace
