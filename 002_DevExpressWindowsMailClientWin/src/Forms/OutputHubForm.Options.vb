' Manages the output options of the hub form: the per-subject checkbox row, option checkboxes and
' paper size kept in a current-user registry key, and the painted preview panel. Option and paper
' handlers save settings through 옵션저장 and then invalidate pnlPreview. Its Paint handler passes the
' selected document to 문서미리보기, which draws a card header and a sample picked by the document's
' option group or code. 공식양식얼개 draws a skeleton table from column titles, taken either from
' JindoDoc or from 얼개열뽑기. 얼개열뽑기 pulls th cells out of generated output and caches them per
' selection. Most methods swallow exceptions, so a failure leaves the screen as it was.
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports DevExpress.WindowsMailClient.Win.Modules.Output

Namespace Forms
Partial Public Class OutputHubForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Rebuilds the subject checkbox row from scratch on each call. The row is shown only for
    ''' "jindoall", or for "jindo" when 전과목고름 is true; otherwise the row is hidden and only the
    ''' preview is repainted.
    ''' </summary>
    Private Sub 과목열갱신()
        Try
            Dim 전과목 As Boolean = (고른문서 IsNot Nothing AndAlso (고른문서.Code = "jindoall" OrElse (고른문서.Code = "jindo" AndAlso 전과목고름())))
            pnl과목열.Visible = 전과목
            If Not 전과목 Then pnlPreview.Invalidate() : Return
            ' Captured before the old controls are cleared, so the user's subject choices survive
            ' the rebuild.
            Dim 고른 = New HashSet(Of String)(고른열과목())
            ' On the first build, with no controls yet, every subject starts checked.
            Dim 처음 = (pnl과목열.Controls.Count = 0)
            ' The controls are copied into an array before Clear. Disposing them while walking
            ' pnl과목열.Controls would change that collection during the loop.
            Dim 옛것(pnl과목열.Controls.Count - 1) As Control
            pnl과목열.Controls.CopyTo(옛것, 0)
            pnl과목열.Controls.Clear()
            For Each 옛 As Control In 옛것
                ' Each label and checkbox gets its own New Font, so the font is disposed together
                ' with its control.
                Dim 옛글꼴 As Font = 옛.Font
                옛.Dispose()
                옛글꼴.Dispose()
            Next
            Dim 이름표 As New Label() With {.Text = "넣을 과목:", .AutoSize = False, .Size = New Size(74, 24), .Font = New Font("맑은 고딕", 9.0!, FontStyle.Bold), .ForeColor = Color.FromArgb(40, 60, 90), .TextAlign = ContentAlignment.MiddleLeft, .BackColor = Color.Transparent}
            pnl과목열.Controls.Add(이름표)
            For Each b In TallallForm.SubjectListFor(고른학년())
                ' Width grows with the name but never drops below 74. For example, a
                ' 4-character name gives 22 + 4*13 = 74.
                Dim k As CheckBox = New CheckBox() With {.Text = b(1), .Tag = b(0), .AutoSize = False, .Size = New Size(Math.Max(74, 22 + b(1).Length * 13), 24), .Font = New Font("맑은 고딕", 9.0!), .ForeColor = Color.FromArgb(44, 58, 73), .BackColor = Color.Transparent}
                ' A subject is checked on the first build or when nothing was selected before.
                ' Otherwise it stays checked only if its code (b(0)) was in the previous
                ' selection; a subject new to this grade therefore starts unchecked.
                k.Checked = If(처음 OrElse 고른.Count = 0, True, 고른.Contains(b(0)))
                AddHandler k.CheckedChanged, AddressOf InvalidatePreview
                pnl과목열.Controls.Add(k)
            Next
            pnlPreview.Invalidate()
        Catch
        End Try
    End Sub

    ' 넣을 과목 체크가 바뀌면 맛보기를 다시 그린다.
    Private Sub InvalidatePreview(sender As Object, e As EventArgs)
        pnlPreview.Invalidate()
    End Sub

    ''' <summary>
    ''' Before reading, 차시 and 병합 are set on, so a missing registry key leaves those two checked.
    ''' The other boxes keep their current state in that case.
    ''' </summary>
    Private Sub 옵션복원()
        chk차시.Checked = True : chk병합.Checked = True
        Try
            Using SettingsKey = Registry.CurrentUser.OpenSubKey(옵션키)
                If SettingsKey Is Nothing Then Return
                ' Values are stored as "1"/"0". A missing or non-string value falls back to the
                ' default, and any stored string other than "1" reads as False.
                Dim 값읽기 As NameDefaultFunc(Of String, Boolean, Boolean) = Function(n As String, 기본 As Boolean) If(TryCast(SettingsKey.GetValue(n), String), If(기본, "1", "0")) = "1"
                chk성취.Checked = 값읽기("성취", False)
                chk평가.Checked = 값읽기("평가", False)
                chk관련.Checked = 값읽기("관련", False)
                chk비고.Checked = 값읽기("비고", False)
                chk학습활동.Checked = 값읽기("학습활동", False)
                chk쪽수.Checked = 값읽기("쪽수", False)
                chk차시.Checked = 값읽기("차시", True)
                chk병합.Checked = 값읽기("병합", True)
                chk누계.Checked = 값읽기("누계", False)
                chk빈줄.Checked = 값읽기("빈줄", False)
                Dim w As String = TryCast(SettingsKey.GetValue("용지"), String)
                ' Any paper value other than "A4W" or "A3", including a missing one, becomes "A4".
                If w = "A4W" OrElse w = "A3" Then _용지 = w Else _용지 = "A4"
            End Using
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' CreateSubKey opens the key or creates it. The value names match those read by 옵션복원, and 누계
    ''' and 빈줄 are stored here too.
    ''' </summary>
    Private Sub 옵션저장()
        Try
            Using SettingsKey = Registry.CurrentUser.CreateSubKey(옵션키)
                SettingsKey.SetValue("성취", If(chk성취.Checked, "1", "0"))
                SettingsKey.SetValue("평가", If(chk평가.Checked, "1", "0"))
                SettingsKey.SetValue("관련", If(chk관련.Checked, "1", "0"))
                SettingsKey.SetValue("비고", If(chk비고.Checked, "1", "0"))
                SettingsKey.SetValue("학습활동", If(chk학습활동.Checked, "1", "0"))
                SettingsKey.SetValue("쪽수", If(chk쪽수.Checked, "1", "0"))
                SettingsKey.SetValue("차시", If(chk차시.Checked, "1", "0"))
                SettingsKey.SetValue("병합", If(chk병합.Checked, "1", "0"))
                SettingsKey.SetValue("누계", If(chk누계.Checked, "1", "0"))
                SettingsKey.SetValue("빈줄", If(chk빈줄.Checked, "1", "0"))
                SettingsKey.SetValue("용지", _용지)
            End Using
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Skipped while isLoading is set, so setting up the form writes nothing. After that, every
    ''' toggle saves all options and repaints the preview.
    ''' </summary>
    Private Sub 옵션바뀜(sender As Object, e As EventArgs) Handles chk성취.CheckedChanged, chk평가.CheckedChanged, chk관련.CheckedChanged, chk비고.CheckedChanged, chk학습활동.CheckedChanged, chk쪽수.CheckedChanged, chk차시.CheckedChanged, chk병합.CheckedChanged, chk누계.CheckedChanged, chk빈줄.CheckedChanged
        If isLoading Then Return
        옵션저장()
        pnlPreview.Invalidate()
    End Sub

    Private Sub 용지고름(sender As Object, e As EventArgs) Handles btnA4.Click, btnA4W.Click, btnA3.Click
        ' The paper is chosen by which button raised the event. Any sender other than btnA4W or
        ' btnA3 means "A4".
        If sender Is btnA4W Then _용지 = "A4W" Else If sender Is btnA3 Then _용지 = "A3" Else _용지 = "A4"
        용지칠하기()
        옵션저장()
        pnlPreview.Invalidate()
    End Sub
    ''' <summary>
    ''' Sets and saves the paper like 용지고름 but does not invalidate the preview; the caller must
    ''' repaint if needed.
    ''' </summary>
    Private Sub 용지설정(p As String)
        _용지 = p
        용지칠하기()
        옵션저장()
    End Sub
    ''' <summary>
    ''' Highlights the one button whose code equals _용지. If _용지 holds some other value, all three
    ''' buttons are drawn plain.
    ''' </summary>
    Private Sub 용지칠하기()
        Try
            Dim je = New Tuple(Of Button, String)() {
                Tuple.Create(btnA4, "A4"),
                Tuple.Create(btnA4W, "A4W"),
                Tuple.Create(btnA3, "A3")}
            For Each k In je
                Dim [on] As Boolean = (_용지 = k.Item2)
                k.Item1.BackColor = If([on], Color.FromArgb(36, 82, 145), Color.White)
                k.Item1.ForeColor = If([on], Color.White, Color.FromArgb(60, 80, 100))
                k.Item1.FlatAppearance.BorderColor = If([on], Color.FromArgb(36, 82, 145), Color.FromArgb(196, 210, 226))
                k.Item1.FlatAppearance.BorderSize = 1
                RoundControl(k.Item1, 14)
            Next
        Catch
        End Try
    End Sub


    Private Sub cboForm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboForm.SelectedIndexChanged
        If isLoading Then Return
        Dim y = 고른양식()
        ' Form "tp" forces 평가 on and "th" forces 성취 on. Setting Checked raises 옵션바뀜, which saves
        ' the options when the form is not loading.
        If y = "tp" Then chk평가.Checked = True Else If y = "th" Then chk성취.Checked = True
        pnlPreview.Invalidate()
        미리보기예약()
    End Sub

    Private Sub pnlPreview_Paint(sender As Object, e As PaintEventArgs) Handles pnlPreview.Paint
        Dim g As Graphics = e.Graphics
        Dim 문서미리 As Boolean = True
        ' Nothing is painted while no document is selected.
        If 문서미리 AndAlso 고른문서 IsNot Nothing Then
            문서미리보기(g, 고른문서)
            Return
        End If
    End Sub

    '얼개도 캐시(문서/양식/학년/반/학기/과목/옵션이 같으면 쓰기에 드는 품을 줄인다)
    Private Function 얼개열뽑기(d As 문서) As String()
        If d Is Nothing Then Return Nothing
        Dim 열쇠 As String = String.Join("/", {d.Code, 고른양식(), 고른학년().ToString, 고른반().ToString, 고른학기(), 고른과목코드(), (If(chk성취.Checked, "1", "0") & If(chk평가.Checked, "1", "0") & If(chk관련.Checked, "1", "0") & If(chk비고.Checked, "1", "0") & If(chk쪽수.Checked, "1", "0") & If(chk차시.Checked, "1", "0") & If(chk학습활동.Checked, "1", "0") & If(chk병합.Checked, "1", "0"))})
        Dim 이미 As String() = Nothing
        If _얼개열캐시.TryGetValue(열쇠, 이미) Then Return 이미
        Dim 나온 As String() = Nothing
        Try
            ' The result of 열기 is treated as a file path if such a file exists; otherwise any
            ' non-empty result is used as the text itself.
            Dim d_계획 As String = 열기(d.Code, 고른학년(), 고른반(), 고른학기(), 고른과목코드(), 고른양식(), Nothing, 현재옵션(), Nothing, "")
            Dim d_글 As String = ""
            If d_계획 <> "" AndAlso File.Exists(d_계획) Then
                d_글 = File.ReadAllText(d_계획)
            ElseIf d_계획 <> "" Then
                d_글 = d_계획
            End If
            If d_글 <> "" Then
                Dim 끝 As Integer = d_글.IndexOf("</table>", StringComparison.OrdinalIgnoreCase)
                ' Only the text before the first "</table>" is searched. When the tag is missing
                ' (-1) or sits at index 0, the whole text is used.
                Dim 머리 As String = If(끝 > 0, d_글.Substring(0, 끝), d_글)
                Dim 칸들 = Regex.Matches(머리, "<th[^>]*>(.*?)</th>", RegexOptions.Singleline)
                Dim 열모 As New List(Of String)()
                For i As Integer = 0 To 칸들.Count - 1
                    ' Inner tags become spaces. A header that ends up empty is kept as a single
                    ' space so its column still takes a slot. At most 14 columns are collected.
                    Dim t As String = Regex.Replace(칸들(i).Groups(1).Value, "<[^>]+>", " ").Trim()
                    If t = "" Then t = " "
                    열모.Add(t)
                    If 열모.Count >= 14 Then Exit For
                Next
                If 열모.Count > 0 Then 나온 = 열모.ToArray()
            End If
        Catch
        End Try
        ' A failed or empty extraction is cached as Nothing too, so the same key is not tried
        ' again.
        _얼개열캐시(열쇠) = 나온
        Return 나온
    End Function


    ''' <summary>
    ''' Returns the display name of the form whose code matches the current choice. If none matches,
    ''' the first listed form's name is used, then d.Name, then "".
    ''' </summary>
    Private Function 양식이름표시(d As 문서) As String
        Try
            If d.양식목록 IsNot Nothing Then
                Dim c As String = 고른양식()
                For Each p In d.양식목록
                    If p.Item1 = c Then Return p.Item2
                Next
                If d.양식목록.Length > 0 Then Return d.양식목록(0).Item2
            End If
        Catch
        End Try
        Return If(d.Name, "")
    End Function

    Private Function 얼개갈래(d As 문서) As String
        '이름(갈래) 제목을 쓰는 과목별·전과목·목록(영역별·관련영역) 셋은 갈래로, 나머지는 빈값을 돌려준다.
        Select Case d.Code
            Case "jd_gwamok", "jd_hak", "jindo", "curri", "jd_jeondam" : Return "과목별"
            Case "jd_all", "jindoall" : Return "전과목"
            Case "kandoc"
                ' For "kandoc" the kind depends on the chosen form: "byarea" gives 영역별, "yeongan"
                ' gives 관련영역, and any other form gives "".
                Return If(고른양식() = "byarea", "영역별", If(고른양식() = "yeongan", "관련영역", ""))
            Case Else : Return ""
        End Select
    End Function


    ''' <summary>
    ''' When 갈래 is set, the title and columns come from JindoDoc; otherwise they come from the form
    ''' name and the cached columns of generated output. With no columns it falls back to 문서미리보기.
    ''' </summary>
    Private Sub 공식양식얼개(g As Graphics, d As 문서, 갈래 As String)
        Try
            Dim nGrade As Integer = 고른학년()
            Dim subj As String = 고른과목코드()


            Dim title As String = If(갈래 <> "", JindoDoc.얼개제목(nGrade, 갈래, subj), 양식이름표시(d))


            Dim cols() As String = If(갈래 <> "", JindoDoc.얼개열들(nGrade, 갈래, subj, chk성취.Checked, chk평가.Checked, chk관련.Checked, chk비고.Checked, chk쪽수.Checked, chk차시.Checked, chk학습활동.Checked, chk병합.Checked), 얼개열뽑기(d))
            If cols Is Nothing OrElse cols.Length = 0 Then 문서미리보기(g, d) : Return


            Dim 줄수 As Integer = 7
            Dim rh As Integer = 24

            ' The card starts 10 pixels below the subject row when that row is shown, else at 44.
            Dim yTop As Integer = If(pnl과목열.Visible, pnl과목열.Bottom + 10, 44)
            ' The card height is fixed: 106 + 7*24 + 46 = 320 pixels, whatever the column count.
            Dim totH As Integer = 106 + 줄수 * rh + 46
            Dim pr As New Rectangle(20, yTop, Math.Max(220, pnlPreview.Width - 40), totH)
            Using path = 둥근사각(pr, 10)
                Using b = New SolidBrush(Color.White) : g.FillPath(b, path) : End Using
                Using pe = New Pen(Color.FromArgb(219, 228, 238)) : g.DrawPath(pe, path) : End Using
            End Using
            Using f = New Font("맑은 고딕", 11.5F, FontStyle.Bold), sb = New SolidBrush(Color.FromArgb(30, 48, 70))
                Dim sz = g.MeasureString(title, f)
                g.DrawString(title, f, sb, pr.X + (pr.Width - sz.Width) / 2.0!, pr.Y + 12)
            End Using
            Dim sub_ As String = AppSettings.gYear & "학년도 " & cboHakki.Text & "  ·  " & AppSettings.gSchool & " " & nGrade & "학년"
            Using f2 = New Font("맑은 고딕", 8.5F), sb2 = New SolidBrush(Color.FromArgb(130, 145, 162))
                Dim ssz = g.MeasureString(sub_, f2)
                g.DrawString(sub_, f2, sb2, pr.X + (pr.Width - ssz.Width) / 2.0!, pr.Y + 38)
            End Using


            Dim gx As Integer = pr.X + 16
            Dim gw As Integer = pr.Width - 32
            Dim hy As Integer = pr.Y + 62
            ' Integer division, so the grid may be a few pixels narrower than gw. For example, gw
            ' 568 with 5 columns gives 113 each, 565 in all. Max(1, …) keeps the width positive
            ' when there are more columns than pixels.
            Dim colW As Integer = Math.Max(1, gw \ cols.Length)

            Using hb = New SolidBrush(Color.FromArgb(226, 234, 245))
                g.FillRectangle(hb, gx, hy, colW * cols.Length, 30)
            End Using
            Using pn_ = New Pen(Color.FromArgb(180, 196, 214))
                Using hf = New Font("맑은 고딕", 7.5F, FontStyle.Bold), ht = New SolidBrush(Color.FromArgb(31, 56, 100)),
                      sf = New StringFormat() With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter}
                    For c As Integer = 0 To cols.Length - 1
                        Dim cr As New Rectangle(gx + c * colW, hy, colW, 30)
                        g.DrawRectangle(pn_, cr)
                        ' Line feeds in a header become spaces so it fits one centred line, with
                        ' an ellipsis when it is too long.
                        g.DrawString(cols(c).Replace(vbLf, " "), hf, ht, cr, sf)
                    Next


                    For r As Integer = 0 To 줄수 - 1
                        Dim ry As Integer = hy + 30 + r * rh
                        For c As Integer = 0 To cols.Length - 1
                            Dim cr As New Rectangle(gx + c * colW, ry, colW, rh)
                            g.DrawRectangle(pn_, cr)
                            Using cbr = New SolidBrush(Color.FromArgb(232, 238, 245))
                                ' Each empty cell gets a grey bar standing for text, at least 6
                                ' pixels wide.
                                g.FillRectangle(cbr, cr.X + 5, cr.Y + 8, Math.Max(6, colW - 12), 7)
                            End Using
                        Next
                    Next
                End Using
            End Using


            Dim ne As New Rectangle(pr.X, hy + 30 + 줄수 * rh + 6, pr.Width, 20)
            Using nf = New Font("맑은 고딕", 8.0F), nb = New SolidBrush(Color.FromArgb(150, 163, 178))
                Dim nmemo As String = "얼개 그림입니다 — [미리보기]를 누르면 실제 모습으로 보여 드립니다."
                Dim nsz = g.MeasureString(nmemo, nf)
                g.DrawString(nmemo, nf, nb, ne.X + (ne.Width - nsz.Width) / 2.0!, ne.Y)
            End Using
            ' The hint label is moved just below the card so it follows the card's height.
            Try : lblHint.Top = pr.Bottom + 16 : Catch : End Try
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' For 학사, 행사 and 시간표 with a design chosen, draws a 470-pixel card with the design sample.
    ''' Everything else gets a 430-pixel card with a sample picked by document code, and unknown
    ''' codes show only a notice.
    ''' </summary>
    Private Sub 문서미리보기(g As Graphics, d As 문서)
        '학사/행사/시간표는 고른 디자인의 실제 모습을 그려 보여 준다.
        If d.옵션갈래 = "학사" OrElse d.옵션갈래 = "행사" OrElse d.옵션갈래 = "시간표" Then
            Dim sel As String = 고른디자인()
            If sel <> "" Then
                Dim fullr As New Rectangle(20, 44, Math.Max(240, pnlPreview.Width - 40), 470)
                Using path = 둥근사각(fullr, 10)
                    Using b = New SolidBrush(Color.White) : g.FillPath(b, path) : End Using
                    Using pe = New Pen(Color.FromArgb(219, 228, 238)) : g.DrawPath(pe, path) : End Using
                End Using
                문서머리(g, fullr, d)
                디자인맛보기(g, fullr, d.옵션갈래, sel)
                Try : lblHint.Top = fullr.Bottom + 14 : Catch : End Try
                Return
            End If
        End If


        Dim r As New Rectangle(20, 44, Math.Max(240, pnlPreview.Width - 40), 430)
        Using path = 둥근사각(r, 10)
            Using b = New SolidBrush(Color.White) : g.FillPath(b, path) : End Using
            Using pe = New Pen(Color.FromArgb(219, 228, 238)) : g.DrawPath(pe, path) : End Using
        End Using
        문서머리(g, r, d)
        ' The content area starts 72 pixels below the card top, leaving room for the header drawn
        ' by 문서머리, with 22-pixel side margins.
        Dim x As Integer = r.X + 22, yTop As Integer = r.Y + 72, w As Integer = r.Width - 44
        Dim op = 문서옵션값()

        Select Case d.Code
            Case "basic", "jeondambasic", "jindoweek", "yeargrid"
                시간표맛보기(g, x, yTop, w, d.Code, op)
            Case "jindomonth"
                달력맛보기(g, x, yTop, w, op)
            Case "hangsa", "hakgyohangsa"
                행사맛보기(g, x, yTop, w, d.Code = "hakgyohangsa", op)
            Case "kancurri", "kansisu"
                목록맛보기(g, x, yTop, w, d.Code, op)
            Case Else
                안내만(g, r, "미리보기를 누르면 화면으로 보여 드립니다.")
        End Select
        Try : lblHint.Top = r.Bottom + 14 : Catch : End Try
    End Sub

End Class
End Namespace
