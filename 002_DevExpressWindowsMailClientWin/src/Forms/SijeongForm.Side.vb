Imports System.IO
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Modules.Output
Imports DevExpress.WindowsMailClient.Win.Modules.Sijeong
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class SijeongForm
    Inherits EduXtraForm

#Region "옆칸"

    ''' <summary>오른쪽 칸을 새로 적는다 — 위는 우리 반 요약, 아래는 고른 학급의 하루와 그날 특별실 쓰임.</summary>
    Private Sub 옆칸갱신()
        ' Picks the first row whose grade and class match the app settings. If no row matches, 우리
        ' is Nothing and the summary shows the no-timetable message.
        Dim 우리 = _줄.FirstOrDefault(Function(z) z.학년 = AppSettings.gHaknyun AndAlso z.반 = AppSettings.gBan)
        lblMine.Text = If(우리 Is Nothing, "우리 반 — 시정표가 없습니다",
            "우리 반  " & 우리.학년 & "-" & 우리.반 & vbCrLf &
            "1교시 " & 학급시정.보기(우리.첫교시) & " · 급식 " & 시각글(우리.급식시각().Item1) & " · 하교 " & 시각글(우리.하교시각()))

        ' Any index outside 0 to _줄.Count - 1, such as -1, empties the lower panel and stops here.
        ' The "우리 반" summary above has already been written.
        If _고른 < 0 OrElse _고른 >= _줄.Count Then
            lblInfo.Text = ""
            Return
        End If
        Dim v = _줄(_고른)
        Dim 글 As New StringBuilder()
        글.AppendLine(v.학년 & "학년 " & v.반 & "반" & If(v.물려받음, "  (학년 정본)", ""))
        글.AppendLine("수업 " & v.수업분 & "분 · 쉬는 " & v.쉬는분 & "분" & If(v.중간놀이분 > 0, " · 중간놀이 " & v.중간놀이분 & "분", ""))
        글.AppendLine()
        ' Break segments ("쉬는") are left out. A time range is printed only when the end is after
        ' the start; otherwise only the start is shown.
        For Each d In v.하루()
            If d.갈래 = "쉬는" Then Continue For
            글.AppendLine(d.이름.PadRight(5) & " " & d.시작글 & If(d.끝 > d.시작, " ~ " & d.끝글, ""))
        Next

        ' A day index of -1 is raised to 0. The index then picks one letter of "월화수목금", so 0 to 4
        ' map to Monday to Friday.
        Dim 요일 = Math.Max(0, cboDay.SelectedIndex)
        ' Room index 0 means no filter: the empty string matches every room in the Where below.
        Dim 방 = If(cboRoom.SelectedIndex > 0, cboRoom.SelectedItem.ToString(), "")
        ' An exception anywhere in the room section is swallowed. Whatever text was built before
        ' it is still shown at the end.
        Try
            Dim 쓰임들 = SijeongRoom.그날쓰임(요일).Where(Function(q) q.학년 = v.학년 AndAlso q.반 = v.반 AndAlso (방 = "" OrElse q.방 = 방)).OrderBy(Function(q) q.교시).ToList()
            글.AppendLine()
            글.AppendLine("■ " & "월화수목금".Substring(요일, 1) & "요일 특별실" & If(방 = "", "", " — " & 방))
            If 쓰임들.Count = 0 Then 글.AppendLine("   쓰는 특별실이 없습니다")
            ' A use is flagged when it is either item of any overlap pair. The check uses Is, so
            ' it matches only the very same objects that 그날쓰임 returned.
            Dim 겹친 = SijeongRoom.겹친것들(요일)
            For Each q In 쓰임들
                Dim 걸림 = 겹친.Any(Function(p) p.Item1 Is q OrElse p.Item2 Is q)
                글.AppendLine("   " & q.교시 & "교시 " & q.방 & " " & q.이름 & " (" & 시각글(q.시작) & "~" & 시각글(q.끝) & ")" & If(걸림, "  ⚠ 겹침", ""))
            Next
        Catch
        End Try
        ' This runs after the Try, so the label always gets the text gathered so far.
        lblInfo.Text = 글.ToString()
    End Sub

#End Region

#Region "옛 자료"

    ''' <summary>옛 시정표 자료를 검사해 잘못이 있으면 위에 알림 띠를 띄운다.</summary>
    Private Sub 옛자료검사()
        ' If reading or checking the old data throws, the issue list becomes empty, and the banner
        ' is then hidden like when there are no issues.
        Try
            _옛흠 = SijeongOld.검사(SijeongOld.읽기())
        Catch
            _옛흠 = New List(Of SijeongOld.흠)()
        End Try
        If _옛흠.Count = 0 Then
            pnlWarn.Visible = False
            Return
        End If
        ' The banner shows the count, the first issue's text, and the number of remaining issues.
        ' For example, 3 issues read "잘못이 3건 … — <first> 외 2건".
        lblWarn.Text = "옛 시정표 자료에 잘못이 " & _옛흠.Count & "건 있습니다 — " & _옛흠(0).말 &
            If(_옛흠.Count > 1, " 외 " & (_옛흠.Count - 1) & "건", "") & "  [바로잡아 넣기]로 고친 값을 넣을 수 있습니다."
        pnlWarn.Visible = True
    End Sub

    Private Sub btnFixOld_Click(sender As Object, e As EventArgs) Handles btnFixOld.Click
        Dim 넣음 = 0
        ' Each row is replaced by its corrected timetable when 바로잡은시정 returns one. Rows with no
        ' correction keep their current value.
        For i As Integer = 0 To _줄.Count - 1
            Dim 고침 = SijeongOld.바로잡은시정(_줄(i).학년, _줄(i).반)
            If 고침 Is Nothing Then Continue For
            _줄(i) = 고침 : 넣음 += 1
        Next
        ' The banner is hidden whether or not anything was replaced.
        pnlWarn.Visible = False
        If 넣음 = 0 Then
            EduMsg.Show(Me, "바로잡을 옛 자료를 읽지 못했습니다.", "학급 시정표")
            Return
        End If
        ' Marks unsaved changes, realigns the time axis, repaints the grid and refreshes the side
        ' panel. Nothing is written until [저장] is pressed.
        _바뀜 = True : 시간축맞추기() : pnlGrid.Invalidate() : 옆칸갱신()
        EduMsg.Show(Me, "학급 " & 넣음 & "곳에 바로잡은 시정을 넣었습니다." & vbCrLf & "[저장]을 눌러야 남습니다.", "학급 시정표")
    End Sub

    Private Sub btnWarnClose_Click(sender As Object, e As EventArgs) Handles btnWarnClose.Click
        pnlWarn.Visible = False
    End Sub

#End Region

#Region "단추"

    Private Sub btnBulk_Click(sender As Object, e As EventArgs) Handles btnBulk.Click
        한꺼번에넣기()
    End Sub

    ' 고른 한 학급의 급식 시각만 고친다
    Private Sub btnLunch_Click(sender As Object, e As EventArgs) Handles btnLunch.Click
        If _고른 < 0 OrElse _고른 >= _줄.Count Then Return
        시각고치기(_줄(_고른), "급식")
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' Only rows not marked 물려받음 are passed to the store. The changed flag is cleared whatever
        ' the returned message says.
        Dim 결과 = SijeongStore.여러줄저장(_줄.Where(Function(r) Not r.물려받음), "")
        _바뀜 = False
        옆칸갱신()
        EduMsg.Show(Me, 결과, "학급 시정표")
    End Sub

    ' 시정표를 한글(hwpx) 문서로 만들어 연다
    Private Sub btnHwp_Click(sender As Object, e As EventArgs) Handles btnHwp.Click
        If Not AppSettings.한글출력허용() Then Return
        Dim 폴더 = Path.Combine(AppSettings.GetBasePath(), "한글출력자료")
        Directory.CreateDirectory(폴더)
        ' The timestamp goes down to the second, so each export within a different second gets its
        ' own file name.
        Dim 경로 = Path.Combine(폴더, "학급 시정표(" & DateTime.Now.ToString("yyyy-MM-dd-HHmmss") & ").hwpx")
        ' Export gets the rows, the by-grade choice and the target path. An empty return is
        ' treated as failure.
        Dim 만든 = SijeongDoc.Export(_줄, rdoByGrade.Checked, 경로)
        If 만든 = "" Then
            EduMsg.Show(Me, "한글 문서를 만들지 못했습니다.", "학급 시정표")
            Return
        End If
        ' The document is opened with its associated program. A failure to launch is ignored.
        Try : Process.Start(만든) : Catch : End Try
    End Sub

#End Region

#Region "시각 입력 창"

    ''' <summary>시각 한 칸을 묻는다. 취소하면 Nothing. 확인글이 있으면 그 체크 칸을 보이고 _전학년첫교시에 담는다.</summary>
    Private Function 시각입력(물음 As String, 처음값 As String, 확인글 As String) As String
        Using 창 As New Form
            창.Text = "학급 시정표"
            창.StartPosition = FormStartPosition.CenterParent
            창.FormBorderStyle = FormBorderStyle.FixedDialog
            창.MinimizeBox = False : 창.MaximizeBox = False : 창.ShowInTaskbar = False
            창.Font = New Font("맑은 고딕", 9.5F)
            창.ClientSize = New Size(460, 150)
            Dim 글 = New Label With {.Text = 물음, .Location = New Point(16, 14), .Size = New Size(428, 40)}
            Dim 칸 = New TextBox With {.Text = If(처음값, ""), .Location = New Point(16, 58), .Width = 120}
            ' The checkbox starts from _전학년첫교시 and is hidden when 확인글 is empty.
            Dim 확인 = New CheckBox With {.Text = 확인글, .Checked = _전학년첫교시, .Location = New Point(150, 60), .AutoSize = True, .Visible = (확인글 <> "")}
            Dim 좋음 = New Button With {.Text = "확인", .DialogResult = DialogResult.OK, .Location = New Point(272, 106), .Size = New Size(80, 30)}
            Dim 그만 = New Button With {.Text = "취소", .DialogResult = DialogResult.Cancel, .Location = New Point(362, 106), .Size = New Size(80, 30)}
            창.Controls.AddRange(New Control() {글, 칸, 확인, 좋음, 그만})
            창.AcceptButton = 좋음 : 창.CancelButton = 그만
            ' Cancel or closing the dialog returns Nothing and leaves _전학년첫교시 unchanged.
            If 창.ShowDialog(Me) <> DialogResult.OK Then Return Nothing
            If 확인글 <> "" Then _전학년첫교시 = 확인.Checked
            ' The text is only trimmed here. Parsing it into a time is left to the caller.
            Return 칸.Text.Trim()
        End Using
    End Function

#End Region

    ''' <summary>한꺼번에 넣기 창의 줄 묶음 — 열쇠(학년 또는 학급)마다 대표 학급 하나.</summary>
    Friend NotInheritable Class BulkInputState
        ''' <summary>
        ''' Keys keeps the order in which each key first appears in Owner._줄.
        ''' </summary>
        Public Keys As New List(Of String)
        Public RoomsByKey As New Dictionary(Of String, 학급시정)
        Public UseAlternate As Boolean
        Public Owner As SijeongForm
        ''' <summary>줄 묶음을 다시 모은다 (학년마다/학급마다를 바꾼 뒤 부른다).</summary>
        Public Context As Action

        Public Sub New(owner As SijeongForm, 학급마다 As Boolean)
            Me.Owner = owner
            UseAlternate = 학급마다
            ' Context points at 모으기 so the mode handlers can regroup after changing UseAlternate,
            ' then rebuild the dialog rows.
            Context = AddressOf 모으기
            모으기()
        End Sub

        ''' <summary>
        ''' Rows whose key is Nothing are skipped. When two rows share a key, only the earlier one
        ''' represents it.
        ''' </summary>
        Private Sub 모으기()
            Keys.Clear() : RoomsByKey.Clear()
            For Each r In Owner._줄
                Dim k = SijeongBulk.열쇠(r, UseAlternate)
                If k Is Nothing OrElse RoomsByKey.ContainsKey(k) Then Continue For
                Keys.Add(k) : RoomsByKey(k) = r
            Next
        End Sub
    End Class

End Class
End Namespace
