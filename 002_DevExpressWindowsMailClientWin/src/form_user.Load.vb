Imports System.Drawing.Drawing2D
Imports System.IO
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.Utils
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Partial Public Class form_user
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set only by 학교명검색하기, which copies the text of one label chosen by the province name typed in
    ''' GradeCombo. An unmatched name leaves the previous value in place.
    ''' </summary>
    Public 시도전체학교명 As String = ""
    ''' <summary>
    ''' Shared by 비밀번호저장 and 비번확인 for every count, read and write against N_PASS_NEW.
    ''' </summary>
    Dim xData As New Class_Data
    Public 신청학교여부 As Boolean = False
    ''' <summary>
    ''' Holds the outcome of the last insert or update in 비밀번호저장, and Button1_Click reads it right
    ''' after that call. When the user declines the overwrite question, the value is not reassigned,
    ''' so it keeps whatever it held before.
    ''' </summary>
    Public 결과 As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    ' 창 아이콘을 앱 아이콘으로 직접 설정합니다.
    Protected Overrides Sub OnHandleCreated(e As EventArgs)
        MyBase.OnHandleCreated(e)
        ' Any failure while loading the icon is swallowed, so the window still opens with its
        ' default icon.
        Try
            Me.Icon = DevExpress.WindowsMailClient.Win.EduAppIcon.앱아이콘(32)
        Catch
        End Try
    End Sub

    ' ── 교무·연구 담당 '체크' 창구 ─────────────────────────────────
    Private _교무연구복원중 As Boolean = False

    ' 현재 화면에서 고른 학반 키(예: 5-1 / 전-이름 / 비-이름).
    ' GyomuRole.내학반키() 와 같은 모양으로 맞춘 것.
    Private Function 고른학반키() As String
        ' Builds the same key shape the role service uses. For example, grade "5" with class "1"
        ' gives "5-1", and a grade starting with 전 and name X gives "전-X". It returns "" when the
        ' grade, or the name or class it needs, is blank. Callers treat "" as no selection.
        Try
            Dim 학 = (GradeCombo.Text & "").Trim
            Dim 성명 = (name1.Text & "").Trim
            If "" = 학 Then Return ""
            ' Only the first character is checked, so any grade text starting with 전 or 비 ignores
            ' the class box.
            If 학.StartsWith("전") Then Return If("" = 성명, "", "전-" & 성명)
            If 학.StartsWith("비") Then Return If("" = 성명, "", "비-" & 성명)
            Dim 반 = (Tban.Text & "").Trim
            ' The grade text is used verbatim, so "5학년" with class "1" would give "5학년-1", not
            ' "5-1".
            If "" = 반 Then Return "" Else Return 학 & "-" & 반
        Catch
            Return ""
        End Try
    End Function

    ' 학반을 고르면 그 학반의 담당 여부로 체크박스를 복원(사라짐 방지).
    Private Sub 교무연구체크갱신()
        ' Raising the flag before setting Checked stops chk교무연구_CheckedChanged from treating this
        ' restore as a user click and pushing it to the server. It also makes 학반칸바뀜 ignore text
        ' changes during the restore.
        _교무연구복원중 = True
        Try
            Dim key = 고른학반키()
            ' If 담당인가 throws, Checked is not assigned and the box keeps its previous state.
            chk교무연구.Checked = ("" <> key AndAlso DevExpress.WindowsMailClient.Win.Services.GyomuRole.담당인가(key))
        Catch
        End Try
        ' The flag is cleared outside the Try, so a failed lookup cannot leave it stuck True and
        ' silence both handlers.
        _교무연구복원중 = False
    End Sub

    ''' <summary>
    ''' Any edit to the grade, name or class box recomputes the key, so the checkbox follows
    ''' whatever class is currently typed.
    ''' </summary>
    Private Sub 학반칸바뀜(sender As Object, e As EventArgs) Handles GradeCombo.TextChanged, name1.TextChanged, Tban.TextChanged
        If _교무연구복원중 Then Return
        교무연구체크갱신()
    End Sub

    ' 사용자가 체크 상태를 바꾸면 그 학반에 저장/해제한다.
    Private Sub chk교무연구_CheckedChanged(sender As Object, e As EventArgs) Handles chk교무연구.CheckedChanged
        ' Changes made by 교무연구체크갱신 or by the reset below stop here, so only user clicks reach the
        ' save logic.
        If _교무연구복원중 Then Return
        Dim key = 고른학반키()
        ' Without a key the check cannot be attributed to any class. After the warning, the box is
        ' unchecked under the guard flag so this handler is not re-entered.
        If "" = key Then
            ShowMessage("교무·연구 담당", "먼저 학년-반(또는 전담·비교과 이름)을 고른 뒤 체크해 주세요.", "", True)
            _교무연구복원중 = True
            chk교무연구.Checked = False
            _교무연구복원중 = False
            Return
        End If
        Try
            ' 이 컴퓨터에서 '내 학반'이면 내 컴퓨터(교사 단위)에도 즉시 반영.
            If key = DevExpress.WindowsMailClient.Win.Services.GyomuRole.내학반키() Then
                ' Only when the chosen key is this computer's own class is a local "1"/"0" setting
                ' written. Other classes are recorded only through 서버에반영.
                DevExpress.WindowsMailClient.Win.Data.EasyEduDb.SetSetting("교무연구담당",
                    If(chk교무연구.Checked, "1", "0"))
            End If
        Catch
        End Try
        ' Starts False so an exception from 서버에반영 is reported the same way as an unsuccessful
        ' server write.
        Dim 반영 = False
        Try
            반영 = DevExpress.WindowsMailClient.Win.Services.GyomuRole.서버에반영(chk교무연구.Checked, key)
        Catch
        End Try
        ' On success 안내 is empty and the message is unchanged. Otherwise one extra line is
        ' appended.
        Dim 안내 = If(반영, "", vbCrLf & "(서버 연결 안 됨 — 이 컴퓨터에만 저장)")
        If chk교무연구.Checked Then
            ShowMessage("교무·연구 담당", "교무·연구 담당으로 등록했습니다." & vbCrLf &
                        "학교 전체 자료를 저장할 수 있습니다." & 안내, "", True)
        Else
            ShowMessage("교무·연구 담당", "교무·연구 담당을 해제했습니다." & vbCrLf &
                        "학교 전체 자료는 보기만 됩니다." & 안내, "", True)
        End If
        목록비고갱신()
    End Sub

    ' 학반 목록의 '비고' 칸에 (교무연구) 를 띄워 누구를 표시합니다.
    Private Sub 목록비고갱신()
        ' Rewrites each row's 비고 cell from a fresh server list, matching on the hidden _id column
        ' that fppload fills with 아이디. A Nothing list leaves the grid untouched.
        Dim 서버목록 As HashSet(Of String)
        Dim 로딩중 As Boolean
        Try
            서버목록 = DevExpress.WindowsMailClient.Win.Services.GyomuRole.서버목록(False)
            If 서버목록 Is Nothing Then Return
            로딩중 = dgvLoading
            ' The previous dgvLoading value is saved and restored afterwards, so a caller that was
            ' already loading keeps its state.
            dgvLoading = True
            For Each g As DataGridViewRow In dgvUser.Rows
                Dim key = SafeS(g.Cells("_id").Value)
                ' Rows with an empty _id always get a blank note.
                g.Cells("비고").Value = If(key <> "" AndAlso 서버목록.Contains(key), "(교무연구)", "")
            Next
            dgvLoading = 로딩중
        Catch
        End Try
    End Sub


    Private Sub form_user_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The title shows 적용년도 followed by 학년도.
        Label54.Text = "사용자 등록  (" & 적용년도 & "학년도)"
        ' 창이 열릴 때 학반을 하나 골라 두므로, 이미 '담당'이면 체크 상태를
        ' 미리 보여준다(사라진 것처럼 보이지 않게). 새로 고를 때도 따라온다.
        교무연구체크갱신()
        ' The name box opens in Hangul input mode.
        Me.name1.ImeMode = ImeMode.Hangul
        ' Fills dgvUser before anything else in this method touches the grid.
        Call fppload()
        Me.Logo.Image = CreateELogo(26)


        ' 창 아이콘을 앱 아이콘으로 직접 설정한다.
        Try
            Me.Icon = DevExpress.WindowsMailClient.Win.EduAppIcon.앱아이콘(32)
        Catch
        End Try

        ' Module values that are still blank fall back to EasyEduDb settings, with AppSettings
        ' values as the defaults.
        If 시도명 = "" Then
            Module_App.시도명 = EasyEduDb.GetSetting("시도", DevExpress.WindowsMailClient.Win.AppSettings.gCity)
        End If
        If 학교명 = "" Then
            Dim 학교명_정제 As String = EasyEduDb.GetSetting("학교명", DevExpress.WindowsMailClient.Win.AppSettings.gSchool)
            Module_App.학교명 = 학교명_정제.Replace("초등학교", "")
        End If
        lsido.Text = 시도명
        lschool.Text = 학교명 & "초등학교"
        GradeCombo.Text = 현재학년
        학년콤보정본으로()
        ' BeginInvoke defers 정본없으면띄우기 until Load has returned and the form's message loop
        ' processes it.
        Me.BeginInvoke(Sub() 정본없으면띄우기())
        ' Each of these assignments fires 학반칸바뀜, so the checkbox is re-evaluated once the full
        ' class is filled in.
        Tban.Text = 현재반
        name1.Text = 현재이름

        현재학년 = GradeCombo.Text
        현재반 = Tban.Text
        현재이름 = name1.Text
        ' The first character of the grade picks the ID format and group. For grades 1–6, grade
        ' "3" with class "2" gives 학반아이디 "3-2" and group "3학년". 전 gives "전-name"/전담, 비 gives
        ' "비-name"/비교과, and 교 gives "name[class]" with the class text as the group. Any other
        ' first character leaves both values unchanged.
        If Strings.Left(현재학년, 1) = "1" Or Strings.Left(현재학년, 1) = "2" Or Strings.Left(현재학년, 1) = "3" Or Strings.Left(현재학년, 1) = "4" Or Strings.Left(현재학년, 1) = "5" Or Strings.Left(현재학년, 1) = "6" Then
            학반아이디 = 현재학년 & "-" & 현재반
            이지에듀그룹명 = Strings.Left(현재학년, 1) & "학년"

        ElseIf Strings.Left(현재학년, 1) = "전" Then
            학반아이디 = "전-" & 현재이름
            이지에듀그룹명 = "전담"
        ElseIf Strings.Left(현재학년, 1) = "비" Then
            학반아이디 = "비-" & 현재이름
            이지에듀그룹명 = "비교과"
        ElseIf Strings.Left(현재학년, 1) = "교" Then
            학반아이디 = 현재이름 & "[" & 현재반 & "]"
            이지에듀그룹명 = 현재반

            ' For the 교 case, the group is mirrored into tgroup.
            tgroup.Text = 현재반
        End If

        ' Mid keeps the first Len−4 characters, so a name ending in 초등학교 loses exactly that
        ' suffix.
        If InStr(학교명, "초등학교") > 0 Then 학교명 = Mid(학교명, 1, Len(학교명) - 4)

        loginpass.Visible = False
        Label1.Visible = False
        Label48.Visible = False

        ' Runs the drop-down-closed handler once, with Nothing for sender and e, so its effects
        ' apply to the initial values.
        thak_DropDownClosed(Nothing, Nothing)

        '' 둥근 모서리
        RoundUI.ApplyRound(8, Button7, Button6, Button5, Button3, Button1, Button4)
        RoundUI.ApplyRound(8, Label3, Label14, Label1)

        '창 중앙
        CenterUtil.CenterToMain(Me)

        ' EASYEDU_PANEL picks a panel to show in place of Panel_Main. Values "7", "11" and "12"
        ' show one panel at (13,78). Value "6" shows Panel11 and then Panel6 on top at (2,2). Any
        ' other non-empty value hides Panel_Main and shows none of these panels.
        Dim gotoPanel As String = Environment.GetEnvironmentVariable("EASYEDU_PANEL")
        If Not String.IsNullOrEmpty(gotoPanel) Then
            Panel_Main.Visible = False

            Select Case gotoPanel
                Case "7" '이지에듀 설정

                    Panel7.Location = New Point(13, 78)
                    Panel7.Visible = True
                    Panel7.BringToFront()

                    Exit Select
                Case "11" 'screen
                    Panel11.Location = New Point(13, 78)
                    Panel11.Visible = True
                    Panel11.BringToFront()

                    Exit Select
                Case "12" 'screen
                    Panel12.Location = New Point(13, 78)
                    Panel12.Visible = True
                    Panel12.BringToFront()

                    Exit Select
                Case "6"
                    Panel11.Location = New Point(13, 78)
                    Panel11.Visible = True
                    Panel11.BringToFront()
                    Panel6.Location = New Point(2, 2)
                    Panel6.Visible = True
                    Panel6.BringToFront()
                    Exit Select
            End Select

        End If

    End Sub

    ''' <summary>
    ''' Draws a rounded square with a corner radius of 24% of the size, filled with a diagonal blue
    ''' gradient, plus a centred white bold "E". For sz 26, cr = CInt(6.24) = 6, so each corner arc
    ''' sits in a 12×12 box, and the font is 11.96 pt.
    ''' </summary>
    Private Function CreateELogo(sz As Integer) As Bitmap
        Dim bmp As New Bitmap(sz, sz)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.SmoothingMode = SmoothingMode.AntiAlias
            Dim cr As Integer = CInt(sz * 0.24)
            Using path As New GraphicsPath()
                ' The arcs go clockwise from the top-left corner, and CloseFigure joins them with
                ' straight edges.
                path.AddArc(0, 0, cr * 2, cr * 2, 180, 90)
                path.AddArc(sz - cr * 2, 0, cr * 2, cr * 2, 270, 90)
                path.AddArc(sz - cr * 2, sz - cr * 2, cr * 2, cr * 2, 0, 90)
                path.AddArc(0, sz - cr * 2, cr * 2, cr * 2, 90, 90)
                path.CloseFigure()
                Using lgb As New LinearGradientBrush(New Rectangle(0, 0, sz, sz),
                        Color.FromArgb(96, 184, 240),
                        Color.FromArgb(38, 113, 182),
                        LinearGradientMode.ForwardDiagonal)
                    g.FillPath(lgb, path)
                End Using
            End Using
            Using fnt As New Font("Segoe UI", sz * 0.46F, FontStyle.Bold)
                Using sf As New StringFormat()
                    sf.Alignment = StringAlignment.Center
                    sf.LineAlignment = StringAlignment.Center
                    g.DrawString("E", fnt, Brushes.White,
                        New RectangleF(0, 0, sz, sz), sf)
                End Using
            End Using
        End Using
        Return bmp
    End Function

    Private Sub form_user_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Clears focus so no control starts out focused when the form first appears.
        Me.ActiveControl = Nothing
    End Sub

    ''' <summary>
    ''' Builds an unsorted table from EasyEduDb.Get학반목록 and binds it to dgvUser. dgvLoading is
    ''' raised for the whole load.
    ''' </summary>
    Private Sub fppload()
        dgvLoading = True
        Dim dt As New DataTable
        dt.Columns.Add("학년반(구분)")
        dt.Columns.Add("아이디")
        dt.Columns.Add("이름")
        dt.Columns.Add("비고")
        dt.Columns.Add("_id")
        dt.Columns.Add("_구분")
        ' If fetching the server list fails, it stays Nothing and every 비고 cell is blank.
        Dim 서버목록 As HashSet(Of String) = Nothing
        Try
            서버목록 = DevExpress.WindowsMailClient.Win.Services.GyomuRole.서버목록(False)
        Catch
        End Try
        Dim 목록 As DataTable
        Try
            목록 = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get학반목록()
            For Each r As DataRow In 목록.Rows
                Dim 구분 As String = SafeS(r("구분"))
                ' Non-numeric grade or class values become 0 through ToI, which displays as "0학년
                ' 0반".
                Dim 학년 As Integer = ToI(r("학년"))
                Dim 반 As Integer = ToI(r("반"))
                Dim 아이디 As String = SafeS(r("아이디"))
                Dim 이름 As String = SafeS(r("교사명"))
                Dim 학반표시 As String =
                If((구분 = "전담" OrElse 구분 = "비교과"), 구분, 학년 & "학년 " & 반 & "반")
                Dim 비고 As String =
                    If(서버목록 IsNot Nothing AndAlso 아이디 <> "" AndAlso 서버목록.Contains(아이디),
                       "(교무연구)", "")
                ' 아이디 is stored twice: once in the visible column and once in hidden _id, which
                ' 목록비고갱신 uses for matching.
                dt.Rows.Add(학반표시, 아이디, 이름, 비고, 아이디, 구분)
            Next
        Catch
            ' Rows added before the failure stay in the table, and it is still bound below.
            Call ShowMessage("알림", "학반 목록을 불러오지 못했습니다.", "", True)
        End Try
        ' The row template height is set before binding, so every bound row is 34 pixels high.
        dgvUser.RowTemplate.Height = 34
        dgvUser.DataSource = dt
        Try
            ' 내부용 열(_id·_구분)은 화면에서 숨긴다.
            dgvUser.Columns("_id").Visible = False
            dgvUser.Columns("_구분").Visible = False

            ' 열 너비를 표 너비에 맞춰 자동으로 채우고, 지정한 비율로 나눈다.
            dgvUser.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            ' Fill weights are relative. 160:100:150:115 sums to 525, so the first column gets
            ' about 30% of the width.
            dgvUser.Columns("학년반(구분)").FillWeight = 160
            dgvUser.Columns("아이디").FillWeight = 100
            dgvUser.Columns("이름").FillWeight = 150
            dgvUser.Columns("비고").FillWeight = 115

            '패널6 처럼 보기 좋게
            dgvUser.EnableHeadersVisualStyles = False
            dgvUser.ColumnHeadersHeight = 34
            With dgvUser.ColumnHeadersDefaultCellStyle
                .BackColor = Color.FromArgb(41, 128, 185)
                .ForeColor = Color.White
                .Font = New Font("맑은 고딕", 10, FontStyle.Bold)
                .Alignment = DataGridViewContentAlignment.MiddleCenter
            End With
            dgvUser.DefaultCellStyle.Font = New Font("맑은 고딕", 10)
            For Each c As DataGridViewColumn In dgvUser.Columns
                ' Sorting is disabled, so rows keep the order returned by Get학반목록.
                c.SortMode = DataGridViewColumnSortMode.NotSortable
                c.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            Next
            dgvUser.Columns("이름").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Catch
        End Try
        ' Binding can leave the first row selected, so the selection is cleared.
        If dgvUser.Rows.Count > 0 Then dgvUser.ClearSelection()
        dgvLoading = False
    End Sub

    Private Function SafeS(o As Object) As String
        ' Both Nothing and DBNull map to "".
        If o Is Nothing OrElse o Is DBNull.Value Then Return ""
        Return o.ToString()
    End Function

    Private Function ToI(o As Object) As Integer
        Dim v As Integer
        ' Empty, DBNull and decimal text all give 0. For example, "3.0" fails Integer.TryParse.
        If Integer.TryParse(SafeS(o), v) Then Return v
        Return 0
    End Function

    Private Shared Function SqlQ(s As String) As String
        ' Doubles single quotes so a value stays inside a quoted SQL literal, for example O'Neil
        ' becomes O''Neil. Nothing becomes "" through the concatenation.
        Return Replace(s & "", "'", "''")
    End Function

    Public Sub 학교명검색하기()

        ' GradeCombo is read here as a province name, and each province maps to one fixed label.
        If GradeCombo.Text = "서울" Then
            시도전체학교명 = FirstLabel.Text
        ElseIf GradeCombo.Text = "부산" Then
            시도전체학교명 = SecondLabel.Text
        ElseIf GradeCombo.Text = "대구" Then
            시도전체학교명 = ThirdLabel.Text
        ElseIf GradeCombo.Text = "인천" Then
            시도전체학교명 = FourthLabel.Text
        ElseIf GradeCombo.Text = "광주" Then
            시도전체학교명 = FifthLabel.Text
        ElseIf GradeCombo.Text = "대전" Then
            시도전체학교명 = SixthLabel.Text
        ElseIf GradeCombo.Text = "울산" Then
            시도전체학교명 = SeventhLabel.Text
        ElseIf GradeCombo.Text = "세종" Then
            시도전체학교명 = EighthLabel.Text
        ElseIf GradeCombo.Text = "경기" Then
            시도전체학교명 = NinthLabel.Text
        ElseIf GradeCombo.Text = "강원" Then
            시도전체학교명 = TenthLabel.Text
        ElseIf GradeCombo.Text = "충북" Then
            시도전체학교명 = EleventhLabel.Text
        ElseIf GradeCombo.Text = "충남" Then
            시도전체학교명 = TwelfthLabel.Text
        ElseIf GradeCombo.Text = "전북" Then
            시도전체학교명 = ThirteenthLabel.Text
        ElseIf GradeCombo.Text = "전남" Then
            시도전체학교명 = FourteenthLabel.Text
        ElseIf GradeCombo.Text = "경북" Then
            시도전체학교명 = FifteenthLabel.Text
        ElseIf GradeCombo.Text = "경남" Then
            시도전체학교명 = SixteenthLabel.Text
        ElseIf GradeCombo.Text = "제주" Then
            시도전체학교명 = SeventeenthLabel.Text
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' The suffix is stripped before validation. Checks then run in order (province, school,
        ' ID, six-character password, confirmation match), and the first failure focuses its box
        ' and exits.
        If InStr(tschool.Text, "초등학교") > 0 Then tschool.Text = Mid(tschool.Text, 1, Len(tschool.Text) - 4)
        If GradeCombo.Text = "" Then
            Call ShowMessage("알림", "시도명이 입력되지 않았습니다.", "", True)
            GradeCombo.Focus()
            Exit Sub
        End If
        If tschool.Text = "" Then
            Call ShowMessage("알림", "학교명이 입력되지 않았습니다.", "", True)
            tschool.Focus()
            Exit Sub
        End If

        If name1.Text = "" Then
            Call ShowMessage("알림", "학반 아이디가 입력되지 않았습니다.", "", True)
            name1.Focus()
            Exit Sub
        End If
        If tpass.Text = "" Then
            Call ShowMessage("알림", "비밀번호가 입력되지 않았습니다.", "", True)
            tpass.Focus()
            Exit Sub
        End If


        ' Len counts characters, so any six characters pass this check.
        If Len(tpass.Text) <> 6 Then
            Call ShowMessage("알림", "비밀번호는 6자리로 입력해주세요.", "", True)
            tpass.Focus()
            Exit Sub
        End If
        If Tpass2.Text <> tpass.Text Then
            Call ShowMessage("알림", "비밀번호 불일치", "", True)
            tpass.Focus()
            Exit Sub
        End If

        비밀번호저장(tpass.Text)

        ' Depends on 비밀번호저장 having just set 결과.
        If 결과 = True Then

            Call ShowMessage("알림", "등록완료.", "", True)
            Me.Close()
            Form_Main.Visible = True
            ' After closing, Form_Main's school label is refreshed in the form
            ' "school초등학교[province]".
            If GradeCombo.Text <> "" And tschool.Text <> "" Then
                시도명 = GradeCombo.Text
                학교명 = tschool.Text
                If InStr(학교명, "초등학교") > 0 Then 학교명 = Mid(학교명, 1, Len(학교명) - 4)
                Form_Main.Tschoolsido.Text = 학교명 & "초등학교[" & 시도명 & "]"
            End If

        Else

            ' On failure the form stays visible so the user can retry.
            Me.Visible = True
        End If

    End Sub

    Private Sub 비밀번호저장(data As String)

        Dim 서버비번 As String = ""
        If data = "123456" Then
            서버비번 = EncryptData("123456")
        Else
            서버비번 = EncryptData(tpass.Text)
        End If

        시도명 = GradeCombo.Text
        학교명 = tschool.Text
        If InStr(학교명, "초등학교") > 0 Then 학교명 = Mid(학교명, 1, Len(학교명) - 4)

        ' The row key is province, school with the suffix re-added, year, and 학반아이디. 학반아이디 and
        ' 이지에듀그룹명 come from form_user_Load, not from the current boxes.
        Dim ex As Integer = 0

        Dburl = "http://account-server.example/"
        ex = xData.ExecuteCount("Select Count(KID) From N_PASS_NEW Where KSIDO = '" & SqlQ(시도명) & "' and KSCHOOL = '" & SqlQ(학교명) & "초등학교' And KYEAR = '" & SqlQ(적용년도) & "' And KID = '" & SqlQ(학반아이디) & "'")

        ' No existing row means a new record is inserted with a 비번등록 note carrying today's date.
        If ex = 0 Then
            xData.Close()
            결과 = xData.Execute("Insert into N_PASS_NEW (KSIDO, KSCHOOL, KID, KYEAR, KPASS, KGROUP, KBIGO) Values ('" & SqlQ(시도명) & "', '" & SqlQ(학교명) & "초등학교', '" & SqlQ(학반아이디) & "', '" & SqlQ(적용년도) & "', '" & SqlQ(서버비번) & "', '" & SqlQ(이지에듀그룹명) & "', '비번등록 : " & Format(Now, "yyyy-MM-dd") & "')")
        Else
            ' An existing row triggers a question. Only a yes overwrites KPASS, using the same
            ' four-column key.
            If ShowQuestion("알림", "아이디와 비밀번호가 이미 존재합니다./비밀번호를 변경하시겠습니까? ", "") = True Then

                ' Before updating, Panel_Main is hidden and Panel7 is shown.
                Panel_Main.Visible = False
                Panel7.Visible = True
                sql = "Update N_PASS_NEW Set KPASS =  '" & SqlQ(서버비번) & "', KBIGO =  '비번수정 : " & Format(Now, "yyyy-MM-dd") & "' Where KSIDO = '" & SqlQ(시도명) & "' and KSCHOOL = '" & SqlQ(학교명) & "초등학교' And KYEAR = '" & SqlQ(적용년도) & "' And KID = '" & SqlQ(학반아이디) & "'"
                xData.Close()
                결과 = xData.Execute(sql)
            Else
                ' Declining exits without assigning 결과.
                Exit Sub
            End If
        End If

        If 결과 = False Then
            Call ShowMessage("알림", "저장 실패.", "", True)

        Else
            ' On success, the plain password is saved under a value name built from province,
            ' school, "passtext_tc" and the class ID, and Form_Main's school, ID and password
            ' boxes are filled.
            WriteData("Software\EasyeduInfo\EasyeduTogether", 시도명 & 학교명 & "passtext_tc" & 학반아이디, tpass.Text)
            Form_Main.Tschoolsido.Text = tschool.Text & "초등학교[" & GradeCombo.Text & "]"
            Form_Main.CmbNum.Text = name1.Text
            Form_Main.tPass.Text = tpass.Text


        End If
        Exit Sub
    End Sub

    Public Sub 비번확인()
        개인웹비밀번호 = ""

        ' 비번확인 counts only rows whose KPASS is non-empty, using the same four-column key as
        ' 비밀번호저장.
        Dburl = "http://account-server.example/"

        Dim ex As Integer = 0
        ex = xData.ExecuteCount("Select Count(KID) From N_PASS_NEW Where KSIDO = '" & SqlQ(시도명) & "' and KSCHOOL = '" & SqlQ(학교명) & "초등학교' And KYEAR = '" & SqlQ(적용년도) & "' And KID = '" & SqlQ(학반아이디) & "' And KPASS <> '" & "'")
        If ex = 0 Then
            EduMsg.Show("비밀번호가 존재하지 않음")
            ' With no stored password, a blank is written under a value name of year plus class
            ' ID, which differs from the name used by 비밀번호저장.
            WriteData("Software\EasyeduInfo\EasyeduTogether", 적용년도 & 학반아이디, "")
        Else
            xData.ExecuteRead("Select KPASS From N_PASS_NEW Where KSIDO = '" & SqlQ(시도명) & "' and KSCHOOL = '" & SqlQ(학교명) & "초등학교' And KYEAR = '" & SqlQ(적용년도) & "' And KID = '" & SqlQ(학반아이디) & "' And KPASS <> '" & "'")
            ' If several rows match, the last one read decides 개인웹비밀번호.
            Do While xData.ReadNext()
                개인웹비밀번호 = DecryptData(xData.Read(0))
            Loop
            ' The decrypted value is compared with tpass.Text. A match sets 비밀번호일치 and stores the
            ' password, and a mismatch clears 비밀번호일치 and shows a message.
            If 개인웹비밀번호 = tpass.Text Then
                비밀번호일치 = True
                WriteData("Software\EasyeduInfo\EasyeduTogether", 적용년도 & 학반아이디, 개인웹비밀번호)
            Else
                EduMsg.Show("비밀번호가 일치하지 않습니다.")
                비밀번호일치 = False
            End If
        End If
    End Sub

End Class
