' Handles the form's buttons and links. One button deletes the selected lesson record from
' tb_tc_data and removes its grid row. The other handlers reload lesson notices for a chosen scope
' or clear the two text boxes. Deletion depends on form state set before the click: the selected
' row, the selected ID, the uploader, the region and the school.
Imports FarPoint.Win.Spread

Partial Public Class Form_viewGong
    Inherits System.Windows.Forms.Form

    Private Sub Button_02_Click(sender As System.Object, e As System.EventArgs) Handles Button_02.Click
        ' Row indexes below 1 count as no selection, so nothing is deleted.
        If 사용자선택로우 < 1 Then Exit Sub
        ' For this one region and school, the uploader check is skipped and Panel4 is shown
        ' instead.
        If 시도명 = "경기" And 학교명 = "사랑해요초등학교" Then
            Panel4.Visible = True
        Else
            ' Otherwise, only the uploader, with a matching region and school, may delete.
            If 조회올린사람 = 내아이디 And 조회시도명 = 시도명 And 조회학교명 = 학교명 Then
            Else
                ShowMessageBox("투클", "올린분만 삭제할 수 있습니다.", True, "")
                Exit Sub
            End If
        End If

        Dim asql As Class_MySql
        asql = New Class_MySql

        If asql.Connect() Then
            IsConnect = True
        Else
            IsConnect = False
            ShowMessageBox("투게더", "데이터베이스 연결실패", True, "")
            Exit Sub
        End If

        asql.Close()
        ' Clear the detail boxes only if they still show the text of the row being deleted.
        If Rich1.Text = Fp1.ActiveSheet.Cells(사용자선택로우, 1).Text Then
            Rich1.Text = "" '수업안내 상세
        End If
        If Rich2.Text = Fp1.ActiveSheet.Cells(사용자선택로우, 3).Text Then
            Rich2.Text = "" '다음수업주제
        End If
        Try
            If asql.Execute("Delete From tb_tc_data Where ID = " & 사용자선택아이디) Then
                ' After removal, the same index holds the following row, and its hidden ID is read
                ' as the new selection.
                Fp1.ActiveSheet.RemoveRows(사용자선택로우, 1)
                If 시도명 = "경기" And 학교명 = "사랑해요초등학교" Then
                Else
                    ShowMessageBox("투클", "삭제했습니다.", True, "")
                End If

                '삭제후 선택로우에 새로운 값 변경
                If 사용자선택로우 > 0 Then
                    사용자선택아이디 = Val(Fp1.ActiveSheet.Cells(사용자선택로우, 0).Tag) '선택로우 숨겨진셀 아이디에서 값찾기
                End If

            Else
                ShowMessageBox("투클", "삭제중 오류가 발생했습니다.", True, "")
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            ShowMessageBox("투클", "삭제중 오류가 발생했습니다.", True, "")
            Me.Cursor = Cursors.Default
        End Try

        asql.Exit()
    End Sub


    ''' <summary>
    ''' Passes the admin scope keyword to the shared loading routine; the link and Label3 pass
    ''' "우리학교" and "모든".
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        '관리자선택
        디비수업안내불러오기("관리자")
    End Sub

    Private Sub mySchool_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles mySchool.LinkClicked
        '우리학교
        디비수업안내불러오기("우리학교")
    End Sub

    ''' <summary>
    ''' Clears both boxes without touching the database.
    ''' </summary>
    Private Sub Label7_Click(sender As System.Object, e As System.EventArgs) Handles Label7.Click
        '창비우기
        Rich1.Text = ""
        Rich2.Text = ""
    End Sub

    Private Sub Label3_Click(sender As System.Object, e As System.EventArgs) Handles Label3.Click
        '전체조회
        디비수업안내불러오기("모든")
    End Sub

End Class
