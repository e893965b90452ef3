' Shows the mismatches between the registry and the timetable passed to Setup, and clears the
' timetable of one selected slot through the 비우기 callback. Setup stores the list, and 그리기 rebuilds
' the rows and the summary from it. The clear handler needs a selected row, an assigned callback
' and a Yes answer. Only a True result removes the entry and redraws; False or an exception leaves
' the list as it was.
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms

    '전담 시간표 점검창 — 명부에 등록한 것과 시간표에 깔린 수업이 어긋난 자리를 보여 줍니다.
    '골라 둔 자리의 시간표는 비우기 콜백으로 비웁니다(사람은 그대로).
    Partial Public Class JeondamPlanCheckForm

        Public Class 어긋난자리
            Public Property 슬롯 As String = ""        'A~T
            Public Property 이름 As String = ""        '그 자리를 맡은 선생님
            Public Property 등록과목 As String = ""    '명부에 등록된 것
            Public Property 등록학년 As String = ""    '명부에 등록된 것
            Public Property 시간표요약 As String = ""   '실제로 깔린 과목들
            Public Property 칸수 As Integer = 0         '몇 칸이 그 자리 것
        End Class

        ''' <summary>
        ''' Each row's Tag holds the same object as this list, so the clear handler can remove the
        ''' selected entry by reference.
        ''' </summary>
        Private _항목 As New List(Of 어긋난자리)
        Public Property 비우기 As Func(Of String, Boolean) = Nothing

        Public Sub New()
            InitializeComponent()
        End Sub

        Public Sub Setup(항목들 As List(Of 어긋난자리))
            ' A Nothing argument becomes an empty list, which 그리기 shows as the "no mismatch" state
            ' with the clear button disabled.
            _항목 = If(항목들, New List(Of 어긋난자리)())
            그리기()
        End Sub

        Private Sub 그리기()
            lvItems.BeginUpdate()
            Try
                lvItems.Items.Clear()
                For Each 항목 In _항목
                    Dim 행 As New ListViewItem(항목.슬롯 & "  " & 항목.이름)
                    행.SubItems.Add((항목.등록과목 & "  /  " & 항목.등록학년).Trim(" "c, "/"c))
                    행.SubItems.Add(항목.시간표요약)
                    행.SubItems.Add(항목.칸수.ToString())
                    행.Tag = 항목
                    lvItems.Items.Add(행)
                Next
                ' Preselecting the first row lets clear act on it without an explicit pick.
                If lvItems.Items.Count > 0 Then lvItems.Items(0).Selected = True
            Finally
                lvItems.EndUpdate()
            End Try

            If _항목.Count = 0 Then
                lblSummary.ForeColor = Color.FromArgb(20, 110, 70)
                lblSummary.Text = "✓ 어긋난 자리가 없습니다 — 명부와 시간표가 서로 맞습니다"
                lblWhy.Text = ""
                btnClear.Enabled = False
                btnClear.BackColor = Color.FromArgb(200, 205, 212)
            Else
                lblSummary.ForeColor = Color.FromArgb(185, 60, 40)
                lblSummary.Text = "⚠ 명부와 시간표가 어긋난 자리 " & _항목.Count & "곳"
                btnClear.Enabled = True
                btnClear.BackColor = Color.FromArgb(192, 57, 43)
            End If
        End Sub

        '골라 둔 자리의 시간표만 비웁니다. 사람(명부)은 그대로입니다.
        Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
            If lvItems.SelectedItems.Count = 0 Then
                EduToast.Show(Me, "비울 자리를 목록에서 골라 주세요", 1500)
                Return
            End If
            ' A row whose Tag is not an 어긋난자리 makes the click do nothing.
            Dim 항목 = TryCast(lvItems.SelectedItems(0).Tag, 어긋난자리)
            If 항목 Is Nothing Then Return
            If 비우기 Is Nothing Then
                EduMsg.Show(Me, "이 창에서는 비울 수 없습니다.", "전담 시간표 점검")
                Return
            End If

            Dim 답 = EduMsg.Show(Me,
                $"[{항목.슬롯} {항목.이름}] 시간표 {항목.칸수}칸을 지웁니다. 되돌릴 수 없습니다. 계속할까요?",
                "이 자리 시간표 비우기",
                MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
            If 답 <> DialogResult.Yes Then Return

            Dim 되었나 As Boolean = False
            ' The cursor is restored in Finally, even when the callback throws and the Catch
            ' returns.
            Dim save = Cursor
            Try
                Cursor = Cursors.WaitCursor
                되었나 = 비우기(항목.슬롯)
            Catch ex As Exception
                EduMsg.Show(Me, "비우는 중 문제가 생겼습니다: " & ex.Message, "전담 시간표 점검")
                Return
            Finally
                Cursor = save
            End Try

            If 되었나 Then
                ' Redrawing re-checks the count, so removing the last entry disables the clear
                ' button.
                _항목.Remove(항목)
                그리기()
                EduToast.Show(Me, $"{항목.슬롯} 자리의 시간표를 비웠습니다 — 208을 다시 조회하면 실시가 바뀝니다", 1500)
            Else
                EduMsg.Show(Me, "비우지 못했습니다 — 서버에 닿지 않았을 수 있습니다.", "전담 시간표 점검")
            End If
        End Sub

        Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
            Me.Close()
        End Sub

    End Class

End Namespace
