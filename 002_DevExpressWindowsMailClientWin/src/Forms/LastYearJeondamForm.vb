' Shows a dialog that reads a past school year's first-semester assignment data through
' JeondamLastYear, lists each teacher with a checkbox, and returns a 맞춤결과 when the user confirms.
' The constructor builds the columns and the year list, loading runs on Shown, and each year
' change reloads. Ticking a box writes back into that teacher's 추천 flag, and 넣기 reads only those
' flags. After DialogResult.OK, the caller reads 넣을것 and 시수그대로.
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
''' <summary>
'''  [작년 전담 배정 불러오기] — 작년 학기의 전담 배정을 읽어,
'''  고른 사람을 올해 명단에 맞춘다.
''' </summary>
Partial Public Class LastYearJeondamForm
    Inherits DevExpress.XtraEditors.XtraForm

    Private ReadOnly _sido As String
    Private ReadOnly _school As String
    Private ReadOnly _올해명부 As List(Of String)
    Private ReadOnly _학급수 As Dictionary(Of Integer, Integer)

    Private _읽은것 As JeondamLastYear.읽기결과 = Nothing
    ''' <summary>
    ''' While 불러오기 fills the list, the combo and ItemChecked handlers check this flag and return at
    ''' once, so setting Checked on new items does not rewrite 추천 or start another load.
    ''' </summary>
    Private _채우는중 As Boolean = False

    ''' <summary>[가져오기]로 확정된 결과 — 호출자가 올해 grid에 채운다.</summary>
    Public Property 넣을것 As JeondamLastYear.맞춤결과 = Nothing

    ''' <summary>시수를 작년 값 그대로 둘 것인가(가져오기=True). [과목·학년만]=False면 시수 끔.</summary>
    Public Property 시수그대로 As Boolean = True

    Public Sub New(sido As String, school As String, 올해명부 As List(Of String), 학급수 As Dictionary(Of Integer, Integer))
        InitializeComponent()
        ' Null arguments become an empty string or an empty list, so later Count calls and
        ' JeondamLastYear calls never get Nothing. _학급수 is kept exactly as given.
        _sido = If(sido, "")
        _school = If(school, "")
        _올해명부 = If(올해명부, New List(Of String)())
        _학급수 = 학급수
        열머리만들기()
        연도목록만들기()
        ' The first load waits for Shown, and the handler removes itself so that showing the form
        ' again does not reload.
        AddHandler Me.Shown, AddressOf OnShownOnce
    End Sub

    Private Sub OnShownOnce(sender As Object, e As EventArgs)
        RemoveHandler Me.Shown, AddressOf OnShownOnce
        불러오기()
    End Sub

    ' ─────────────────────── 뼈대 ───────────────────────
    Private Sub 열머리만들기()
        lstTeachers.Columns.Clear()
        lstTeachers.Columns.Add("작년 이름", 130)
        lstTeachers.Columns.Add("과목", 150)
        lstTeachers.Columns.Add("담당학년", 110)
        lstTeachers.Columns.Add("시수", 80, HorizontalAlignment.Center)
        lstTeachers.Columns.Add("저장한 때", 150)
        lstTeachers.Columns.Add("올해 누구에게", 130)
        lstTeachers.Columns.Add("비고", 220)
    End Sub

    ' ─────────────────────── 연도 ───────────────────────
    Private Sub 연도목록만들기()
        Dim 올해 As Integer = 0
        ' If gYear is missing, does not parse, or is below 2000, the current calendar year is
        ' used. For example, gYear "2025" gives the items "2024학년도 (작년)" and "2023학년도".
        If Not Integer.TryParse((If(AppSettings.gYear, "")).Trim(), 올해) OrElse 올해 < 2000 Then 올해 = DateTime.Now.Year
        cboYear.Items.Clear()
        cboYear.Items.Add($"{올해 - 1}학년도 (작년)")
        cboYear.Items.Add($"{올해 - 2}학년도")
        cboYear.SelectedIndex = 0
    End Sub

    Private Function 고른연도() As String
        Dim 글 As String = If(cboYear.SelectedItem, "").ToString()
        ' Takes the leading digits of the item text, so "2024학년도 (작년)" gives "2024". If there are
        ' no digits, the year from JeondamLastYear.지난해() is used.
        Dim 숫자부분 As String = New String(글.TakeWhile(Function(c) Char.IsDigit(c)).ToArray())
        Return If(숫자부분 = "", JeondamLastYear.지난해(), 숫자부분)
    End Function

    Private Sub cboYear_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboYear.SelectedIndexChanged
        If _채우는중 Then Return
        불러오기()
    End Sub

    ' ─────────────────────── 불러오기 ───────────────────────
    Private Sub 불러오기()
        Try
            _채우는중 = True
            Me.Cursor = Cursors.WaitCursor
            lstTeachers.Items.Clear()

            ' The semester is always "1학기". If the read fails, the error is shown and both buttons
            ' are disabled, and Finally still clears _채우는중 and resets the cursor.
            _읽은것 = JeondamLastYear.읽기(_sido, _school, 고른연도(), "1학기")
            If Not _읽은것.성공 Then
                lblNotice.Text = "읽지 못했습니다 — " & _읽은것.오류
                단추켜기(False)
                Return
            End If

            ' Called before matching and listing, so each item's Checked state is whatever 추천
            ' holds after this call.
            JeondamLastYear.추천고르기(_읽은것, _올해명부.Count)

            ' 목록에 보일 자리: 먼저 올해로 맞춰, 작년사람→올해자리 짝.
            Dim 올해맞춤 As JeondamLastYear.맞춤결과 = JeondamLastYear.올해로맞추기(_읽은것, _올해명부, Nothing)

            For Each 사람 In _읽은것.교사들
                Dim li As New ListViewItem(사람.이름)
                li.Checked = 사람.추천
                li.Tag = 사람
                li.SubItems.Add(사람.과목글())                    ' 과목
                li.SubItems.Add(사람.학년글())                    ' 담당학년
                li.SubItems.Add(If(사람.시수합 > 0, CStr(사람.시수합) & "시간", "—"))
                li.SubItems.Add(If(사람.저장시각, ""))
                ' The pair is found by reference (Is), so it relies on 짝들 holding the same 작년교사
                ' objects as 교사들.
                Dim 짝 = 올해맞춤.짝들.FirstOrDefault(Function(p) p.작년 Is 사람)
                li.SubItems.Add(If(짝 Is Nothing, "", 짝.올해이름))
                ' The 비고 column shows 붙인길 for recommended teachers and 뺀까닭 for the others.
                li.SubItems.Add(If(사람.추천, If(짝 Is Nothing, "", 짝.붙인길), 사람.뺀까닭))
                If Not 사람.추천 Then li.ForeColor = Color.FromArgb(150, 156, 164)
                lstTeachers.Items.Add(li)
            Next

            안내다시쓰기()
            단추켜기(_읽은것.교사들.Count > 0)
        Catch ex As Exception
            lblNotice.Text = "오류: " & ex.Message
        Finally
            _채우는중 = False
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub 단추켜기(on_ As Boolean)
        btnApplyAll.Enabled = on_
        btnApplyShape.Enabled = on_
    End Sub

    ' ─────────────────────── 안내 ───────────────────────
    Private Sub 안내다시쓰기()
        Dim 글 As New System.Text.StringBuilder
        If _읽은것 IsNot Nothing Then
            Dim 고른수 = lstTeachers.CheckedItems.Count
            If 고른수 > 0 Then
                글.AppendLine($"고른 {고른수}명을 [가져오기]로 담습니다.  (못 담는 줄은 「비고」 칸에)")
            Else
                글.AppendLine("가져올 사람을 위에서 체크하세요.  (못 담는 줄은 「비고」 칸에)")
            End If
            Try
                ' If 반수달라진곳 throws, the empty Catch just leaves this line out of the notice.
                If JeondamLastYear.반수달라진곳(_읽은것, _학급수).Count > 0 Then
                    글.AppendLine("반 수가 달라진 학년은 알아서 맞춥니다.")
                End If
            Catch
            End Try
        End If
        ' A bare LF becomes CRLF, and the CR+CRLF that an existing CRLF turns into is then
        ' collapsed back. For example, "a\r\nb" becomes "a\r\r\nb" and then "a\r\nb".
        lblNotice.Text = 글.ToString().TrimEnd().Replace(vbLf, vbCrLf).Replace(vbCr & vbCrLf, vbCrLf)
    End Sub

    Private Sub lstTeachers_ItemChecked(sender As Object, e As ItemCheckedEventArgs) Handles lstTeachers.ItemChecked
        If _채우는중 Then Return
        Try
            Dim 사람 = TryCast(e.Item.Tag, JeondamLastYear.작년교사)
            ' Writing the check back into 추천 is what 넣기 later filters on. The grey used here
            ' matches the colour of unrecommended rows.
            If 사람 IsNot Nothing Then 사람.추천 = e.Item.Checked
            e.Item.ForeColor = If(e.Item.Checked, Color.Black, Color.FromArgb(150, 156, 164))
            안내다시쓰기()
        Catch
        End Try
    End Sub

    ' ─────────────────────── 버튼 ───────────────────────
    Private Sub btnApplyAll_Click(sender As Object, e As EventArgs) Handles btnApplyAll.Click
        넣기(True)
    End Sub

    Private Sub btnApplyShape_Click(sender As Object, e As EventArgs) Handles btnApplyShape.Click
        넣기(False)
    End Sub

    Private Sub 넣기(시수까지 As Boolean)
        Try
            If _읽은것 Is Nothing Then Return
            Dim 고른 As List(Of JeondamLastYear.작년교사) = _읽은것.교사들.Where(Function(x) x.추천).ToList()
            If 고른.Count = 0 Then
                EduMsg.Show(Me, "가져올 것을 하나도 고르지 않으셨습니다.", Me.Text)
                Return
            End If
            ' Matching is computed again from the current 추천 flags rather than reusing the pairing
            ' made at load time. The confirmation message counts the chosen teachers and those in
            ' 못담음.
            Dim 맞춤 As JeondamLastYear.맞춤결과 = JeondamLastYear.올해로맞추기(_읽은것, _올해명부, Nothing)

            Dim 글 As String = $"{고른.Count}건을 올해 배정에 넣습니다." & vbCrLf
            If Not 시수까지 Then 글 &= "시수는 올해 기준으로 새로 잡고, 과목·학년 모양만 가져옵니다." & vbCrLf
            If 맞춤.못담음.Count > 0 Then
                글 &= vbCrLf & $"🔴올해 선생님이 모자라 {맞춤.못담음.Count}건은 담기지 않습니다." & vbCrLf
            End If
            글 &= vbCrLf & "지금 배정이 있으면 덮어씁니다. 넣을까요?"
            If EduMsg.Show(Me, 글, Me.Text,
                MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return

            ' The result is set only after the user answers Yes, so closing any other way leaves
            ' 넣을것 as Nothing.
            Me.넣을것 = 맞춤
            Me.시수그대로 = 시수까지
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            EduMsg.Show(Me, "넣지 못했습니다: " & ex.Message, Me.Text)
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        ' Cancel clears any earlier result, so the caller sees Nothing.
        Me.넣을것 = Nothing
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
End Namespace
