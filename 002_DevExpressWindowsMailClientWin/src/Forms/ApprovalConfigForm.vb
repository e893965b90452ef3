Imports DevExpress.WindowsMailClient.Win.Data

Namespace Forms

    ''' <summary>
    ''' 주간학습안내 결재란 설정 — 사용 여부와 결재 칸 이름(최대 4칸).
    ''' 학년·반·학년도마다 설정 테이블에 "사용|이름1|이름2…" 로 저장한다.
    ''' </summary>
    Public Class ApprovalConfigForm
        Inherits EduXtraForm

        ''' <summary>
        ''' MAX_NAMES sets how many name boxes there are and drives the layout loop. With four boxes
        ''' spaced 82 px apart, the last one spans 266 to 340 px, which fits inside the 360 px
        ''' client width.
        ''' </summary>
        Private Const MAX_NAMES As Integer = 4
        Private chkUse As CheckBox
        ''' <summary>
        ''' The array has an upper bound of MAX_NAMES - 1, so it holds exactly four boxes. The
        ''' constructor fills every slot, and Names reads them all.
        ''' </summary>
        Private ReadOnly txtNames(MAX_NAMES - 1) As TextBox

        Public Sub New(useApproval As Boolean, names As String())
            Me.Text = "결재란 설정"
            Me.Font = New Font("맑은 고딕", 9)
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.StartPosition = FormStartPosition.CenterParent
            Me.ClientSize = New Size(360, 200)
            Me.BackColor = Color.White

            chkUse = New CheckBox() With {.Text = "결재란 사용 (한글 출력에 결재란 표를 넣습니다)", .Checked = useApproval,
                                          .Location = New Point(20, 18), .AutoSize = True}
            Controls.Add(chkUse)
            Controls.Add(New Label() With {.Text = "결재 칸 이름 (왼쪽부터, 빈 칸은 쓰지 않음)", .Location = New Point(20, 52), .AutoSize = True})
            For i As Integer = 0 To MAX_NAMES - 1
                txtNames(i) = New TextBox() With {.Location = New Point(20 + i * 82, 76), .Size = New Size(74, 24),
                                                  .TextAlign = HorizontalAlignment.Center}
                ' If names is Nothing, the boxes stay empty. Any names past the fourth are
                ' ignored.
                If names IsNot Nothing AndAlso i < names.Length Then txtNames(i).Text = names(i)
                Controls.Add(txtNames(i))
            Next
            Dim btnOk As New Button() With {.Text = "저장", .DialogResult = DialogResult.OK, .Location = New Point(176, 150), .Size = New Size(80, 30)}
            Dim btnCancel As New Button() With {.Text = "취소", .DialogResult = DialogResult.Cancel, .Location = New Point(262, 150), .Size = New Size(80, 30)}
            Controls.Add(btnOk)
            Controls.Add(btnCancel)
            Me.AcceptButton = btnOk
            Me.CancelButton = btnCancel
        End Sub

        Public ReadOnly Property UseApproval As Boolean
            Get
                Return chkUse.Checked
            End Get
        End Property

        ''' <summary>빈 칸을 뺀 결재 칸 이름들.</summary>
        Public ReadOnly Property Names As String()
            Get
                ' Each box is trimmed and blank boxes are dropped, so gaps close up and positions
                ' are not kept. Example: boxes "담임", "", "교감" give {"담임", "교감"}.
                Return txtNames.Select(Function(t) t.Text.Trim()).Where(Function(n) n <> "").ToArray()
            End Get
        End Property

        ''' <summary>
        ''' The key is scoped to year, grade and class. Example: hak 3 and ban 2 give "결재란_" &amp;
        ''' yr &amp; "_3_2".
        ''' </summary>
        Private Shared Function SettingKey(hak As Integer, ban As Integer, yr As String) As String
            Return "결재란_" & yr & "_" & hak & "_" & ban
        End Function

        ''' <summary>
        ''' (사용 여부, 이름들). 저장된 것이 없으면 사용 안 함, 이름은 머리글의 결재형식(없으면 담임·교감).
        ''' </summary>
        Public Shared Function LoadSetting(hak As Integer, ban As Integer, yr As String) As Tuple(Of Boolean, String())
            ' The stored format is the flag followed by names, separated by "|". For example,
            ' "1|담임|교감" means in use with two names. Any first field other than "1" reads as not
            ' in use.
            Dim raw As String = EasyEduDb.GetSetting(SettingKey(hak, ban, yr), "")
            If raw <> "" Then
                Dim parts = raw.Split("|"c)
                ' A saved value wins even when it has no names. For example, "0" gives (False,
                ' empty array) and does not fall back to the header.
                Return Tuple.Create(parts(0) = "1", parts.Skip(1).Where(Function(n) n <> "").ToArray())
            End If
            ' This fallback is used only when nothing is saved. It starts from the default; a
            ' non-blank 결재형식 in the header replaces it, and any exception keeps the default.
            Dim fmt As String = "담임 + 교감"
            Try
                Dim row As DataRow = EasyEduDb.Get주안머리글(hak, ban, yr)
                If row IsNot Nothing AndAlso Convert.ToString(row("결재형식")).Trim() <> "" Then fmt = Convert.ToString(row("결재형식"))
            Catch
            End Try
            ' This path always reports not in use. The format splits on "+". Example: "담임 + 교감"
            ' gives {"담임", "교감"}.
            Return Tuple.Create(False, fmt.Split("+"c).Select(Function(n) n.Trim()).Where(Function(n) n <> "").ToArray())
        End Function

        Public Shared Sub SaveSetting(hak As Integer, ban As Integer, yr As String, useApproval As Boolean, names As String())
            ' "|" is removed from each name because it is the field separator. A null array, or a
            ' null entry, becomes empty, and empty names are dropped.
            Dim clean = If(names, New String() {}).Select(Function(n) If(n, "").Replace("|", "").Trim()).Where(Function(n) n <> "")
            ' Example: True with {"담임", "교감"} is stored as "1|담임|교감". False with no names is
            ' stored as "0".
            EasyEduDb.SetSetting(SettingKey(hak, ban, yr), If(useApproval, "1", "0") & String.Concat(clean.Select(Function(n) "|" & n)))
        End Sub

    End Class

End Namespace
