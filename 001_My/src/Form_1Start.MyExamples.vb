Imports FarPoint.Win.Spread

Partial Public Class Form_1Start
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 저장 saves the filled FpMy rows under the current user, year, term and subject. The data value
    ''' ("M", "E" or "D") is written into fhak2, so it decides which earlier rows this save
    ''' replaces. After the inserts and deletes, 조회 reloads FpMy from the table, and a "D" save also
    ''' runs Button7_Click_1 before that reload.
    ''' </summary>
    Private Sub 저장(ByVal data As String)
        Me.Cursor = Cursors.WaitCursor

        Dim Class_YeApi As New Class_YeApi
        Dim value = data

        ' A failed Connect only sets IsConnect and shows a message. The method still goes on to
        ' the queries below.
        If Class_YeApi.Connect() Then
            IsConnect = True
        Else
            IsConnect = False
            ShowMessageBox("투게더", "데이터베이스 연결실패", True, "")
        End If

        적용과목2 = "선별"

        ' This gives the ten-character yyyy-MM-dd text stored in lastdate, which 조회 later shows in
        ' column 5.
        Dim saveDate As String = Format(Now, "yyyy-MM-dd")
        Dim 공유여부 As String = 0

        ' 공유여부 stays "0" unless 내예문공유여부 is True. It is stored in fshare for every inserted row.
        If 내예문공유여부 = True Then
            공유여부 = "1"
        End If

        Class_YeApi.Close()


        ' "M" and "E" pick the earlier rows whose fhak2 is not 'D', and "D" picks only 'D' rows. A
        ' save of one kind therefore never replaces rows of the other kind.
        If value = "M" Then '작성중에 계속 저장
            ShowMessageBox("나의예문관리", "나의 예문을 저장합니다.\n이지에듀에서 내예문(최신예문)을 다운받으세요.", True, "")

            sql = "Select id From tb_ye Where fhak2 <> 'D' And fmail = '" & 내메일 & "' And fyear = '" & 적용년도 & "' And fhaki = '" & 적용학기 & "' And fsub = '" & 적용과목 & "' And fsub2 = '" & 적용과목2 & "'"
        ElseIf value = "E" Then
            ShowMessageBox("나의예문관리", "나의 예문을 저장합니다.\n이지에듀에서 내예문(최신예문)을 다운받으세요.", True, "")

            sql = "Select id From tb_ye Where fhak2 <> 'D' And fmail = '" & 내메일 & "' And fyear = '" & 적용년도 & "' And fhaki = '" & 적용학기 & "' And fsub = '" & 적용과목 & "' And fsub2 = '" & 적용과목2 & "'"
        ElseIf value = "D" Then '나의예문을 공유예문으로 저장
            ShowMessageBox("나의예문관리", 학교명 & "초등학교 [" & 시도명 & "] 동학년 (" & 내학년 & ") 예문을 저장합니다.\n이지에듀에서 내예문(최신예문)을 다운받으세요.", True, "")

            sql = "Select id From tb_ye Where fhak2 = 'D' And fmail = '" & 내메일 & "' And fyear = '" & 적용년도 & "' And fhaki = '" & 적용학기 & "' And fsub = '" & 적용과목 & "' And fsub2 = '" & 적용과목2 & "'"

        End If

        ' 이전 행은 새 행이 모두 들어간 뒤에 id로 지웁니다. 중간에 실패하면 새로 넣은 행만 지워 이전 예문을 남깁니다.
        Dim 이전행sql As String = sql
        ' Read(0) is id, the only column the query returns. The list is filled before any insert,
        ' so it holds only rows that existed before this call.
        Dim 이전id As New List(Of String)
        If Class_YeApi.ExecuteRead(이전행sql) Then
            Do While Class_YeApi.ReadNext
                이전id.Add(Class_YeApi.Read(0))
            Loop
        Else
            ' If the id query fails, nothing has been written yet, so leaving here keeps the table
            ' as it was.
            MsgBox("저장실패1")
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        ' The loop walks every grid row; after 조회 that is 500 rows, indexes 0 to 499.
        Dim Rcount As Integer = FpMy.ActiveSheet.RowCount - 1

        For i = 0 To Rcount

            Dim val2 As String = FpMy.ActiveSheet.Cells(i, 1).Text
            Dim val3 As String = FpMy.ActiveSheet.Cells(i, 2).Text
            Dim val4 As String = FpMy.ActiveSheet.Cells(i, 3).Text
            Dim val5 As String = FpMy.ActiveSheet.Cells(i, 4).Text

            ' A row is skipped only when both column 3 and column 4 are empty. Because i still
            ' counts skipped rows, fsun keeps the grid row index with gaps. For example, filled
            ' rows 0 and 2 save fsun 0 and 2.
            If val4 = "" And val5 = "" Then
                Continue For
            End If

            ' Columns 1 and 2 double each quote so apostrophes survive in the SQL text. Columns 3
            ' and 4 have their quotes removed entirely.
            val2 = val2.Replace("'", "''")
            val3 = val3.Replace("'", "''")
            val4 = val4.Replace("'", "")
            val5 = val5.Replace("'", "")

            If InStr(val4, "'") > 0 Then
                MsgBox(val4)
            End If

            ' The value argument goes into fhak2 and 대분류 into fsub3. The row index i goes in
            ' unquoted as fsun.
            sql = "Insert into tb_ye (fmail, fyear, fsido, fschool, fhak, fhak2, fhaki, fsun, fsub, fsub2, fsub3, fyoung, fdan, fye, fye2, fshare, lastdate ) Values "
            sql = sql & "('" & 내메일 & "', '" & 적용년도 & "', '" & 시도명 & "', '" & 학교명 & "', '" & 내학년 & "', '" & value & "', '" & 적용학기 & "', " & i & ", '" & 적용과목 & "', '" & 적용과목2 & "', '" & 대분류 & "', '" & val2 & "', '" & val3 & "', '" & val4 & "', '" & val5 & "', '" & 공유여부 & "', '" & saveDate & "')"
            Class_YeApi.Close()

            If Class_YeApi.Execute(sql) Then
            Else
                MsgBox("저장실패2")
                MsgBox(sql)
                ' The same query matches both old and new rows, because each new row's fhak2 fits
                ' its filter: "M" and "E" are not 'D', and "D" is 'D'. Any id missing from 이전id
                ' was therefore inserted during this call.
                Class_YeApi.ExecuteRead(이전행sql)
                Do While Class_YeApi.ReadNext
                    If Not 이전id.Contains(Class_YeApi.Read(0)) Then Class_YeApi.Execute("Delete From tb_ye Where id = " & Class_YeApi.Read(0))
                Loop
                Me.Cursor = Cursors.Default
                Exit Sub
            End If


        Next

        ' Old rows are removed one at a time. At the first failed delete the loop stops, so the
        ' remaining old ids stay in the table next to the new rows.
        For Each id In 이전id
            If Class_YeApi.Execute("Delete From tb_ye Where id = " & id) Then
            Else
                MsgBox("저장실패3")
                Exit For
            End If
        Next

        If value = "D" Then

            Button7_Click_1(Nothing, Nothing)

        End If

        조회()

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Button7_Click deletes every row for the user, year, term and subject, whatever its fhak2,
    ''' and then re-inserts the FpMy rows. Those rows carry no fhak2, fsub3 or fshare, and saveDate
    ''' is a 14-digit yyyyMMddHHmmss text. Unlike 저장, it deletes first, so an insert failure partway
    ''' leaves only the rows inserted before it.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs)

        Me.Cursor = Cursors.WaitCursor

        Dim Class_YeApi As New Class_YeApi
        If Class_YeApi.Connect() Then
            IsConnect = True
        Else
            IsConnect = False
            ShowMessageBox("투게더", "데이터베이스 연결실패", True, "")
        End If
        Dim saveDate As String = Format(Now, "yyyyMMddHHmmss")

        Class_YeApi.Close()

        sql = "Delete From tb_ye Where fmail = '" & 내메일 & "' And fyear = '" & 적용년도 & "' And fhaki = '" & 적용학기 & "' And fsub = '" & 적용과목 & "' And fsub2 = '" & 적용과목2 & "'"

        If Class_YeApi.Execute(sql) Then
        Else
            MsgBox("저장실패")
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        Dim Rcount As Integer = FpMy.ActiveSheet.RowCount - 1

        For i = 0 To Rcount

            Dim val2 As String = FpMy.ActiveSheet.Cells(i, 1).Text
            Dim val3 As String = FpMy.ActiveSheet.Cells(i, 2).Text
            Dim val4 As String = FpMy.ActiveSheet.Cells(i, 3).Text
            Dim val5 As String = FpMy.ActiveSheet.Cells(i, 4).Text

            ' The same skip rule as in 저장 applies, so fsun again keeps the grid row index.
            If val4 = "" And val5 = "" Then
                Continue For
            End If


            val2 = val2.Replace("'", "''")
            val3 = val3.Replace("'", "''")
            val4 = val4.Replace("'", "")
            val5 = val5.Replace("'", "")


            ' This column list leaves out fhak2, fsub3 and fshare.
            sql = "Insert into tb_ye (fmail, fyear, fsido, fschool, fhak, fhaki, fsun, fsub, fsub2, fyoung, fdan, fye, fye2, lastdate ) Values "
            sql = sql & "('" & 내메일 & "', '" & 적용년도 & "', '" & 시도명 & "', '" & 학교명 & "', '" & 내학년 & "', '" & 적용학기 & "', " & i & ", '" & 적용과목 & "', '" & 적용과목2 & "', '" & val2 & "', '" & val3 & "', '" & val4 & "', '" & val5 & "', '" & saveDate & "')"
            Class_YeApi.Close()

            If Class_YeApi.Execute(sql) Then
            Else
                MsgBox("저장실패")
                Me.Cursor = Cursors.Default
                Exit Sub
            End If

        Next

        Me.Cursor = Cursors.Default

    End Sub


    Private Sub Label7_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Label7.Click
        조회()
    End Sub

    ''' <summary>
    ''' 조회 refills FpMy with the user's saved rows for 적용년도 whose fhak2 is not 'D'. When 내아이디 starts
    ''' with "전", the queries also filter fhak on 내학년. It then sets column 2's visibility in both
    ''' grids, refills FpE through the loader chosen by 샘플예문종류, and writes 적용과목 to the registry.
    ''' </summary>
    Public Sub 조회()
        Me.Cursor = Cursors.WaitCursor

        Label7.Text = "나의 선별예문 (" & 적용과목 & ")"
        Label2.Text = 적용년도 & "학년도 " & 내학년 & " " & 적용학기
        Label3.Text = 적용년도 & "학년도 " & 내학년 & " " & 적용학기

        Dim Class_YeApi As New Class_YeApi
        If Class_YeApi.Connect() Then
            IsConnect = True
        Else
            IsConnect = False
            ShowMessageBox("투게더", "데이터베이스 연결실패", True, "")
        End If
        '나의 작성 이전자료중 처음조회
        If Mid(내아이디, 1, 1) = "전" Then
            sql = "Select Count(fsun) From tb_ye Where fhak = '" & 내학년 & "' And fmail = '" & 내메일 & "' And fhak2 <> 'D' And fyear = '" & 적용년도 & "' And fhaki = '" & 적용학기 & "' And fsub = '" & 적용과목 & "' And fsub2 = '" & 적용과목2 & "'"
        Else
            sql = "Select Count(fsun) From tb_ye Where fmail = '" & 내메일 & "' And fhak2 <> 'D' And fyear = '" & 적용년도 & "' And fhaki = '" & 적용학기 & "' And fsub = '" & 적용과목 & "' And fsub2 = '" & 적용과목2 & "'"

        End If

        Class_YeApi.Close()
        Totalcount = Class_YeApi.ExecuteCount(sql)
        If Totalcount = 0 Then
        Else
            ' This RowCount is replaced on the next step, so FpMy always has 500 rows when filling
            ' starts, whatever Totalcount is.
            FpMy.ActiveSheet.RowCount = Totalcount + 20
        End If

        FpMy.ActiveSheet.RowCount = 500 '행수를 Max로 만들고....

        Dim Rcount As Integer = FpMy.ActiveSheet.RowCount - 1
        ' Columns 0 to 5 are blanked in every row so that a shorter result doesn't leave earlier
        ' text below it.
        For i = 0 To Rcount
            FpMy.ActiveSheet.Cells(i, 0).Text = ""
            FpMy.ActiveSheet.Cells(i, 1).Text = ""
            FpMy.ActiveSheet.Cells(i, 2).Text = ""
            FpMy.ActiveSheet.Cells(i, 3).Text = ""
            FpMy.ActiveSheet.Cells(i, 4).Text = ""
            FpMy.ActiveSheet.Cells(i, 5).Text = ""
        Next


        If Mid(내아이디, 1, 1) = "전" Then
            sql = "Select id, fsun, fyoung, fdan, fye, fye2, fsido, fschool, fhak, lastdate From tb_ye Where fhak = '" & 내학년 & "' And fmail = '" & 내메일 & "' And fyear = '" & 적용년도 & "' And fhak2 <> 'D' And fhaki = '" & 적용학기 & "' And fsub = '" & 적용과목 & "' And fsub2 = '" & 적용과목2 & "' order by fsun"
        Else
            sql = "Select id, fsun, fyoung, fdan, fye, fye2, fsido, fschool, fhak, lastdate From tb_ye Where fmail = '" & 내메일 & "' And fyear = '" & 적용년도 & "' And fhaki = '" & 적용학기 & "' And fhak2 <> 'D' And fsub = '" & 적용과목 & "' And fsub2 = '" & 적용과목2 & "' order by fsun"

        End If
        Class_YeApi.Close()
        If Class_YeApi.ExecuteRead(sql) Then
            Dim 행 As Integer = 0
            ' Records come in fsun order into consecutive grid rows. Read(2) to Read(5) go to
            ' columns 1 to 4, and Read(9) (lastdate) goes to column 5. For example, the third
            ' record lands in row 2 and shows 3 in column 0.
            Do While Class_YeApi.ReadNext
                FpMy.ActiveSheet.Cells(행, 0).Text = 행 + 1
                FpMy.ActiveSheet.Cells(행, 1).Text = Class_YeApi.Read(2)
                FpMy.ActiveSheet.Cells(행, 2).Text = Class_YeApi.Read(3)
                FpMy.ActiveSheet.Cells(행, 3).Text = Class_YeApi.Read(4)
                FpMy.ActiveSheet.Cells(행, 4).Text = Class_YeApi.Read(5)
                FpMy.ActiveSheet.Rows(행).Height = FpMy.ActiveSheet.Rows(행).GetPreferredHeight + 10
                FpMy.ActiveSheet.Cells(행, 5).Text = Class_YeApi.Read(9)
                행 = 행 + 1
            Loop
        Else
            MsgBox("조회실패")
        End If


        '창체 행동종합은 년도열 invisivle 처리
        If 대분류 = "행동종합" Or 대분류 = "창체" Then
            ' Column 2 holds fdan. It is hidden or shown in both grids together, so they keep the
            ' same visible layout for drag and drop.
            FpE.ActiveSheet.SetColumnVisible(2, False)
            FpMy.ActiveSheet.SetColumnVisible(2, False)
        Else
            FpE.ActiveSheet.SetColumnVisible(2, True)
            FpMy.ActiveSheet.SetColumnVisible(2, True)
        End If

        ' Any other value of 샘플예문종류 leaves FpE as it was.
        If 샘플예문종류 = "quarivio" Then
            이지에듀조회()
        ElseIf 샘플예문종류 = "과거내예문" Then
            과거내자료조회()
        ElseIf 샘플예문종류 = "공유예문" Or 샘플예문종류 = "동학년공유예문" Or 샘플예문종류 = "나의완성형예문" Or 샘플예문종류 = "전체완성형예문" Then
            공유조회()
        End If


        ' This moves the active cell to the top-left and scrolls it into view after the reload.
        FpMy.ActiveSheet.SetActiveCell(0, 0)
        FpMy.ShowCell(0, 0, FpMy.ActiveSheet.ActiveRowIndex, FpMy.ActiveSheet.ActiveColumnIndex, VerticalPosition.Center, HorizontalPosition.Center)

        Me.Cursor = Cursors.Default

        ' 적용과목 is stored as the value 내예문관리과목 under this key after every reload.
        WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "내예문관리과목", 적용과목)

    End Sub

    ''' <summary>
    ''' 과거내자료조회 loads the user's rows for 과거년도 into FpE. It applies the same 내아이디 "전" filter on fhak
    ''' as 조회 but no fhak2 filter, so 'D' rows are included. Setting 샘플예문종류 makes each later 조회 call
    ''' reload FpE through this method.
    ''' </summary>
    Private Sub 과거내자료조회()
        Me.Cursor = Cursors.WaitCursor

        Dim Class_YeApi As New Class_YeApi
        If Class_YeApi.Connect() Then
            IsConnect = True
        Else
            IsConnect = False
            ShowMessageBox("투게더", "데이터베이스 연결실패", True, "")
        End If

        샘플예문종류 = "과거내예문"

        '나의 작성 이전자료중 처음조회
        If Mid(내아이디, 1, 1) = "전" Then
            sql = "Select Count(fsun) From tb_ye Where fhak = '" & 내학년 & "' And fmail = '" & 내메일 & "' And fyear = '" & 과거년도 & "' And fhaki = '" & 적용학기 & "' And fsub = '" & 적용과목 & "' And fsub2 = '" & 적용과목2 & "'"
        Else
            sql = "Select Count(fsun) From tb_ye Where fmail = '" & 내메일 & "' And fyear = '" & 과거년도 & "' And fhaki = '" & 적용학기 & "' And fsub = '" & 적용과목 & "' And fsub2 = '" & 적용과목2 & "'"

        End If

        Class_YeApi.Close()
        Totalcount = Class_YeApi.ExecuteCount(sql)
        ' A nonzero count sets FpE to that many rows plus 20 blank ones, for example 35 becomes
        ' 55. A zero count leaves the row count unchanged.
        If Totalcount = 0 Then
        Else
            FpE.ActiveSheet.RowCount = Totalcount + 20
        End If


        Dim Rcount As Integer = FpE.ActiveSheet.RowCount - 1

        For i = 0 To Rcount
            FpE.ActiveSheet.Cells(i, 0).Tag = ""
            FpE.ActiveSheet.Cells(i, 0).Text = ""
            FpE.ActiveSheet.Cells(i, 1).Text = ""
            FpE.ActiveSheet.Cells(i, 2).Text = ""
            FpE.ActiveSheet.Cells(i, 3).Text = ""
            FpE.ActiveSheet.Cells(i, 4).Text = ""
            FpE.ActiveSheet.Cells(i, 5).Text = ""
            ' Tags and the text color of columns 3 and 4 are reset along with the text, so no
            ' marking from another loader carries over.
            FpE.ActiveSheet.Cells(i, 3).ForeColor = Color.Black
            FpE.ActiveSheet.Cells(i, 4).ForeColor = Color.Black
        Next

        If Mid(내아이디, 1, 1) = "전" Then
            sql = "Select id, fsun, fyoung, fdan, fye, fye2, fsido, fschool, fhak, lastdate From tb_ye Where fhak = '" & 내학년 & "' And fmail = '" & 내메일 & "' And fyear = '" & 과거년도 & "' And fhaki = '" & 적용학기 & "' And fsub = '" & 적용과목 & "' And fsub2 = '" & 적용과목2 & "' order by fsun"
        Else
            sql = "Select id, fsun, fyoung, fdan, fye, fye2, fsido, fschool, fhak, lastdate From tb_ye Where fmail = '" & 내메일 & "' And fyear = '" & 과거년도 & "' And fhaki = '" & 적용학기 & "' And fsub = '" & 적용과목 & "' And fsub2 = '" & 적용과목2 & "' order by fsun"

        End If
        Class_YeApi.Close()
        과거학년 = ""
        If Class_YeApi.ExecuteRead(sql) Then
            Dim 행 As Integer = 0
            Do While Class_YeApi.ReadNext
                FpE.ActiveSheet.Cells(행, 0).Tag = ""
                FpE.ActiveSheet.Cells(행, 0).Text = 행 + 1
                FpE.ActiveSheet.Cells(행, 1).Text = Class_YeApi.Read(2)
                FpE.ActiveSheet.Cells(행, 2).Text = Class_YeApi.Read(3)
                FpE.ActiveSheet.Cells(행, 3).Text = Class_YeApi.Read(4)
                FpE.ActiveSheet.Cells(행, 4).Text = Class_YeApi.Read(5)
                FpE.ActiveSheet.Rows(행).Height = FpE.ActiveSheet.Rows(행).GetPreferredHeight + 10
                과거학년 = Class_YeApi.Read(8)
                FpE.ActiveSheet.Cells(행, 5).Text = Class_YeApi.Read(9)
                행 = 행 + 1
            Loop
        Else
            MsgBox("조회실패")
        End If
        Label15.Text = 과거년도 & "학년도 " & 과거학년 & " " & 적용학기 & " 나의 선별예문 (" & 적용과목 & ")"
        FpE.ActiveSheet.SetActiveCell(0, 0)
        FpE.ShowCell(0, 0, FpE.ActiveSheet.ActiveRowIndex, FpE.ActiveSheet.ActiveColumnIndex, VerticalPosition.Center, HorizontalPosition.Center)
        Me.Cursor = Cursors.Default
    End Sub


End Class
