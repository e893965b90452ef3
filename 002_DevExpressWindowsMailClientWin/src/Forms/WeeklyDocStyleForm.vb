' Lets the user edit a weekly document output style through eight checkboxes, two text boxes and
' five theme radio buttons, and persists it with WeeklyDocStyle.Save. Load fills the controls from
' WeeklyDocStyle.Load. 화면값 reads the controls into a 값 object, and 화면반영 writes one back onto them.
' 값JSON and JSON값 convert a 값 to a one-line JSON string and back; that string is sent to the AI
' call, shared with other users, and parsed when an AI answer or an import comes back. Network
' calls run on a worker task, disable their button meanwhile, and post results to the UI thread
' with BeginInvoke.
Imports System.Text.Json
Imports DevExpress.WindowsMailClient.Win.Utils
Namespace Forms

''' <summary>
''' 주간교육계획 문서 출력 양식 설정 창
''' - 사용자가 쪽수·차시·비고·특별콘텐츠·기념일·시수계, 그리고 견출 문구를 자유롭게 정한다.
''' - "AI로 정하기": 말 한 줄로 양식을 정해 칸에 반영하고, AI가 되묻는 말이 있으면 보여 준다.
''' </summary>
Public Partial Class WeeklyDocStyleForm
    Inherits EduXtraForm

    ''' <summary>저장 버튼을 눌러 닫았나</summary>
    Public Property Saved As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub WeeklyDocStyleForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Styling failures are swallowed, so the form still opens and loads its values even if the
        ' design helpers throw.
        Try
            EasyEduDesign.ApplyHeaderGradient(panHeader)
            EasyEduDesign.ApplyPremiumButton(btnSave, Color.FromArgb(41, 128, 185), 8, Nothing)
            RoundUI.ApplyRound(btnClose, 8)
        Catch
        End Try

        ' This mirrors 화면반영 field by field, so both must be kept in step when 값 changes.
        Dim p = DevExpress.WindowsMailClient.Win.Modules.Output.WeeklyDocStyle.Load()
        chk쪽수.Checked = p.쪽수
        chk차시.Checked = p.차시
        chk비고.Checked = p.비고
        chk특콘.Checked = p.특별콘텐츠
        chk기념일.Checked = p.기념일
        chk가정통신.Checked = p.가정통신
        chk시수계.Checked = p.시수계
        chk큰글자.Checked = p.큰글자
        txt제목.Text = p.제목
        txt부제.Text = p.부제
        테마라디오(p.테마)
    End Sub

    Private Sub 테마라디오(t As String)
        ' Any theme not listed here, including Nothing, checks rb기본, which 라디오테마 reads back as "".
        ' A listed theme round-trips: "민트" checks rb민트 and reads back as "민트".
        Select Case If(t, "")
            Case "파스텔" : rb파스텔.Checked = True
            Case "민트" : rb민트.Checked = True
            Case "블루" : rb블루.Checked = True
            Case "네이비" : rb네이비.Checked = True
            Case Else : rb기본.Checked = True
        End Select
    End Sub

    ''' <summary>
    ''' Tests the buttons in a fixed order and returns the first match. With rb기본 or no listed
    ''' button checked it returns "".
    ''' </summary>
    Private Function 라디오테마() As String
        If rb파스텔.Checked Then Return "파스텔"
        If rb민트.Checked Then Return "민트"
        If rb블루.Checked Then Return "블루"
        If rb네이비.Checked Then Return "네이비"
        Return ""
    End Function

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' Saving happens before Saved and DialogResult are set. If Save throws, the dialog stays
        ' open and neither flag is set.
        Dim p = 화면값()
        [Modules].Output.WeeklyDocStyle.Save(p)
        Saved = True
        DialogResult = DialogResult.OK
        Close()
    End Sub

    ''' <summary>
    ''' Closing this way writes nothing, leaves Saved False and leaves DialogResult at its default.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Close()
    End Sub

    ''' <summary>화면의 체크·문구를 양식 객체로</summary>
    Private Function 화면값() As [Modules].Output.WeeklyDocStyle.값
        ' The text boxes are trimmed here, so surrounding spaces never reach the saved style, the
        ' shared JSON or the AI request.
        Return New [Modules].Output.WeeklyDocStyle.값() _
        With {.쪽수 = chk쪽수.Checked, .차시 = chk차시.Checked, .비고 = chk비고.Checked,
              .특별콘텐츠 = chk특콘.Checked, .기념일 = chk기념일.Checked,
              .가정통신 = chk가정통신.Checked, .시수계 = chk시수계.Checked,
              .큰글자 = chk큰글자.Checked,
              .제목 = txt제목.Text.Trim(), .부제 = txt부제.Text.Trim(),
              .테마 = 라디오테마()}
    End Function

    ''' <summary>양식 객체를 화면에 반영 (가져오거나 AI가 만들어 준 뒤)</summary>
    Private Sub 화면반영(v As [Modules].Output.WeeklyDocStyle.값)
        ' A Nothing value leaves the screen unchanged; callers also check for Nothing first and
        ' show their own message.
        If v Is Nothing Then Return
        chk쪽수.Checked = v.쪽수
        chk차시.Checked = v.차시
        chk비고.Checked = v.비고
        chk특콘.Checked = v.특별콘텐츠
        chk기념일.Checked = v.기념일
        chk가정통신.Checked = v.가정통신
        chk시수계.Checked = v.시수계
        chk큰글자.Checked = v.큰글자
        txt제목.Text = v.제목
        txt부제.Text = v.부제
        테마라디오(v.테마)
    End Sub

    ''' <summary>양식 객체를 JSON 한 줄로 (공유·AI 전송용)</summary>
    Private Function 값JSON(v As [Modules].Output.WeeklyDocStyle.값) As String
        ' Builds the JSON by concatenation with fixed keys that JSON값 reads back. For example, all
        ' flags on except 큰글자, 제목 "A", an empty 부제 and theme "민트" give
        ' {"pageno":true,…,"big":false,"title":"A","sub":"","theme":"민트"}.
        Return "{""pageno"":" & Low(v.쪽수) & ",""chasi"":" & Low(v.차시) & ",""memo"":" & Low(v.비고) &
               ",""content"":" & Low(v.특별콘텐츠) & ",""anniv"":" & Low(v.기념일) &
               ",""letter"":" & Low(v.가정통신) & ",""sisu"":" & Low(v.시수계) &
               ",""big"":" & Low(v.큰글자) &
               ",""title"":""" & J(v.제목) & """,""sub"":""" & J(v.부제) & """,""theme"":""" & J(v.테마) & """}"
    End Function
    ''' <summary>
    ''' JSON accepts only lower-case true and false, not the "True"/"False" that Boolean.ToString
    ''' gives.
    ''' </summary>
    Private Shared Function Low(b As Boolean) As String
        Return If(b, "true", "false")
    End Function
    Private Shared Function J(s As String) As String
        ' Backslashes are escaped before quotes, so the backslashes added for quotes are not
        ' doubled again. Nothing becomes an empty string. For example, a"b\c becomes a\"b\\c.
        Return If(s, "").Replace("\", "\\").Replace("""", "\""")
    End Function

    ''' <summary>JSON 한 줄 → 양식 객체 (없는 항목은 기본값, 디자인은 지금 고른 것)</summary>
    Private Function JSON값(json As String) As [Modules].Output.WeeklyDocStyle.값
        ' A parse error, or a root that is not an object (which makes TryGetProperty throw), ends
        ' in the Catch and returns Nothing. Each caller treats Nothing as unreadable.
        Try
            Using doc As JsonDocument = JsonDocument.Parse(json)
                Dim r = doc.RootElement
                ' Takes a flag only when its value is JSON true or false. A missing key or any
                ' other kind, such as the string "true" or the number 1, gives the default.
                Dim b As Func(Of String, Boolean, Boolean) =
                    Function(n, dv)
                        Dim el As JsonElement
                        If r.TryGetProperty(n, el) AndAlso (el.ValueKind = JsonValueKind.True OrElse
                                                            el.ValueKind = JsonValueKind.False) Then Return el.GetBoolean()
                        Return dv
                    End Function
                ' Missing or non-string text values become empty strings, so 제목 and 부제 are never
                ' Nothing from here.
                Dim s As Func(Of String, String) =
                    Function(n)
                        Dim el As JsonElement
                        If r.TryGetProperty(n, el) AndAlso el.ValueKind = JsonValueKind.String Then Return If(el.GetString(), "")
                        Return ""
                    End Function
                ' Every flag defaults to on except 큰글자, which defaults to off. For example,
                ' {"big":true} alone yields all eight flags checked.
                Dim v = New [Modules].Output.WeeklyDocStyle.값() With {
                    .쪽수 = b("pageno", True), .차시 = b("chasi", True), .비고 = b("memo", True),
                    .특별콘텐츠 = b("content", True), .기념일 = b("anniv", True),
                    .가정통신 = b("letter", True), .시수계 = b("sisu", True),
                    .큰글자 = b("big", False),
                    .제목 = s("title"), .부제 = s("sub")}
                Dim th As JsonElement
                ' Unlike the other fields, a missing or non-string theme keeps the theme currently
                ' chosen on screen instead of resetting it. A string theme, even an empty one,
                ' replaces it.
                If r.TryGetProperty("theme", th) AndAlso th.ValueKind = JsonValueKind.String Then
                    v.테마 = If(th.GetString(), "")
                Else
                    v.테마 = 라디오테마()
                End If
                Return v
            End Using
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>말 한 줄로 양식 만들기 (AI)</summary>
    Private Sub btnAi_Click(sender As Object, e As EventArgs) Handles btnAi.Click
        Dim 말 As String = txtAi.Text.Trim()
        If 말 = "" Then
            EduMsg.Show("원하는 양식을 말로 적어 주세요. (예: 쪽수 빼고 제목에 강아지 그림)", "출력 양식",
                                Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
            txtAi.Focus()
            Return
        End If
        ' The current screen is captured as JSON on the UI thread before the task starts, so the
        ' worker never reads controls.
        Dim 현재 As String = 값JSON(화면값())
        ' The button is re-enabled in the UI callback before any result is checked, so every
        ' answer, failed or not, restores it.
        btnAi.Enabled = False
        btnAi.Text = "만드는 중…"
        System.Threading.Tasks.Task.Run(Sub()
                                            Dim answer As String = ""
                                            ' gSchool, gHaknyun, a dash and gBan are concatenated;
                                            ' for example "X", 2 and 3 give "X2-3".
                                            Dim sch As String = AppSettings.gSchool & CStr(AppSettings.gHaknyun) & "-" & CStr(AppSettings.gBan)
                                            ' A Nothing result is treated as failure, and answer
                                            ' is appended to the warning shown to the user.
                                            Dim json = Services.EduApiClient.AiTalkStyle(sch, 말, 현재, answer)
                                            Try
                                                ' Results are marshalled back with BeginInvoke. If
                                                ' that throws, for example because the form was
                                                ' closed meanwhile, the result is dropped.
                                                BeginInvoke(New UiCallback(Sub()
                                                                               btnAi.Enabled = True
                                                                               btnAi.Text = "AI로 정하기"
                                                                               If json Is Nothing Then
                                                                                   EduMsg.Show("AI를 부르지 못했습니다. " & answer, "출력 양식",
                                                                                                     Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning)
                                                                                   Return
                                                                               End If
                                                                               ' The answer is parsed twice: once into a style, and
                                                                               ' again after applying it, to look for an optional
                                                                               ' "ask" text that is shown as a question.
                                                                               Dim v = JSON값(json)
                                                                               If v Is Nothing Then
                                                                                   EduMsg.Show("AI 답을 읽지 못했습니다.", "출력 양식",
                                                                                                     Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning)
                                                                                   Return
                                                                               End If
                                                                               화면반영(v)
                                                                               Try
                                                                                   Using doc As JsonDocument = JsonDocument.Parse(json)
                                                                                       Dim qEl As JsonElement
                                                                                       ' A non-string "ask" makes GetString throw. The
                                                                                       ' empty Catch ignores that, and the applied style
                                                                                       ' stays.
                                                                                       If doc.RootElement.TryGetProperty("ask", qEl) Then
                                                                                           Dim q As String = If(qEl.GetString(), "")
                                                                                           If q <> "" Then EduMsg.Show(q, "출력 양식",
                                                                                                                       Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Question)
                                                                                       End If
                                                                                   End Using
                                                                               Catch
                                                                               End Try
                                                                               ' The prompt is cleared only after a readable
                                                                               ' answer, so it remains for another try after any
                                                                               ' failure.
                                                                               txtAi.Text = ""
                                                                           End Sub))
                                            Catch
                                            End Try
                                        End Sub)
    End Sub

    Private Sub btnShare_Click(sender As Object, e As EventArgs) Handles btnShare.Click
        Dim 이름 As String = ""
        ' An exception from InputBox leaves the name empty. That cancels the share just like
        ' pressing Cancel or entering only spaces.
        Try : 이름 = InputBox("공유할 양식 이름을 적어 주세요." & vbCrLf & "(예: 2학년 알림장형)", "양식 공유", CStr(AppSettings.gHaknyun) & "학년 양식") : Catch : End Try
        If 이름.Trim() = "" Then Return
        Dim 값 As String = 값JSON(화면값())
        btnShare.Enabled = False
        System.Threading.Tasks.Task.Run(Sub()
                                            Dim msg As String = ""
                                            ' Sends the trimmed name and the current screen's
                                            ' JSON; a Nothing gSchool is passed as an empty
                                            ' string.
                                            Dim ok = Services.EduApiClient.ShareDocStyle(If(AppSettings.gSchool, ""), 이름.Trim(), 값, msg)
                                            Try
                                                BeginInvoke(New UiCallback(Sub()
                                                                               btnShare.Enabled = True
                                                                               If ok Then
                                                                                   EduMsg.Show("양식을 공유했습니다. 다른 선생님이 [가져오기]에서 볼 수 있어요.", "양식 공유",
                                                                                                     Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                                                                               Else
                                                                                   EduMsg.Show("공유하지 못했습니다. " & msg, "양식 공유",
                                                                                                     Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning)
                                                                               End If
                                                                           End Sub))
                                            Catch
                                            End Try
                                        End Sub)
    End Sub

    Private Sub btnImport_Click(sender As Object, e As EventArgs) Handles btnImport.Click
        Using dlg As New DocStyleImportForm()
            ' Only an OK result with a non-empty pick is parsed. Through JSON값, a picked style
            ' without a theme keeps the current theme.
            If dlg.ShowDialog(Me) = DialogResult.OK AndAlso dlg.PickedStyle <> "" Then
                Dim v = JSON값(dlg.PickedStyle)
                If v IsNot Nothing Then
                    화면반영(v)
                Else
                    EduMsg.Show("가져온 양식을 읽지 못했습니다.", "출력 양식", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning)
                End If
            End If
        End Using
    End Sub
End Class
End Namespace
