' Loads lesson-guide and materials entries from the MySQL table tb_tc_data for the unit and page
' chosen on Form_1Tc, lists them in the Fp1 spread, and lets the user pick or edit one before
' sending it back. Load fills the labels and both rich boxes from the shared 조회* values, then
' calls 디비수업안내불러오기 with a scope chosen by 투클수업동학년만. That method rebuilds Fp1 from row 1 down and
' keeps each record id in the Tag of column 0. Clicking a row copies its texts into Rich1 and
' Rich2. Button_03 writes them into column 12 of Form_1Tc's grid, raises fhit on a matching record
' and sets 공유저장방법 for the caller.
Imports System
Imports System.Reflection
Imports System.Windows.Forms
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win
Imports FarPoint
Imports System.Data.SqlClient

Partial Public Class Form_viewGong
    Inherits System.Windows.Forms.Form

    Private Sub Form_viewGong_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            ' The style bits are ORed into the base values, so every style the base class sets
            ' stays in place.
            Dim cp As CreateParams = MyBase.CreateParams
            cp.Style = cp.Style Or &H20000
            cp.ClassStyle = cp.ClassStyle Or &H8
            Return cp
        End Get
    End Property

    Private Sub Label_Title_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label_Title.MouseMove
        ' Only a left-button drag passes the form's handle to ControlDrag; plain mouse movement
        ' over the title does nothing.
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Call ControlDrag(Me.Handle)
        End If
    End Sub

    Private Sub PictureBox_Title_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_Title.MouseMove
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Call ControlDrag(Me.Handle)
        End If
    End Sub

    Sub DoubleBuffer(Grid As DataGridView)
        Dim DGV As Type
        DGV = Grid.GetType()
        ' DoubleBuffered is a protected member of the control, so it can only be reached through
        ' reflection with the NonPublic flag.
        Dim dbProp As PropertyInfo = DGV.GetProperty("DoubleBuffered", BindingFlags.Instance Or BindingFlags.NonPublic)
        dbProp.SetValue(Grid, True, Nothing)
    End Sub

    Private Sub Form_viewGong_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The dialog opens 150 pixels right of and below the current position of Form_1Tc.
        Me.Top = Form_1Tc.Top + 150
        Me.Left = Form_1Tc.Left + 150

        Label4.Text = 조회소단원
        Label5.Text = 조회학습주제 & vbNewLine & "(" & 조회쪽수 & "쪽)"
        ' The materials label is hidden, not blanked, when no reference text exists.
        If 조회참고준비물 <> "" Then
            Label6.Text = "*준비물참고" & vbNewLine & 조회참고준비물
        Else
            Label6.Visible = False
        End If

        '탭에서 선택한 수업안내 와 준비물을 여기 화면에 표시함        
        Rich1.Text = 조회수업안내
        Rich2.Text = 조회준비물

        '이미 동학년자료공유사용으로 투클셋팅되어있으면 수업안내라벤텍스트 h
        If 투클수업동학년만 Then
            Label1.Text = "수업안내 (우리학교 동학년만 사용_다른학교와 공유되지 않음)"
            디비수업안내불러오기("우리학교")
        Else '투클에서 타학교도 함께사용
            디비수업안내불러오기("모든")
            mySchool.Visible = True
        End If

        '경기 사랑해요 일때는 보이는데
        If 시도명 = "경기" And 학교명 = "사랑해요초등학교" Then
            Panel4.Visible = True
            ComboBox1.Text = 조회학년
        End If

    End Sub

    ''' <summary>
    ''' Backslashes are doubled first and single quotes second, so the value cannot close the quoted
    ''' SQL literal it is placed in. For example, it's becomes it''s and a\b becomes a\\b.
    ''' </summary>
    Private Function 쿼리값(ByVal 값 As String) As String
        Return Replace(Replace(값, "\", "\\"), "'", "''")
    End Function

    ''' <summary>
    ''' data selects the query scope: "관리자" filters by grade only, "우리학교" by this province and
    ''' school, "모든" by grade, subject, unit and page (followed by a second query), and "타학교" by
    ''' other province and school with fonly = 'n'.
    ''' </summary>
    Sub 디비수업안내불러오기(ByVal data As String)
        Dim m_MySql As New Class_MySql

        If m_MySql.Connect Then
            IsConnect = True
        Else
            IsConnect = False
            ShowMessageBox("투게더", "데이터베이스 연결실패", True, "")
        End If


        조회시도명 = 시도명
        조회학교명 = 학교명

        ' Every branch selects the same eight columns in the same order, because the read loops
        ' below take the values by index 0 to 7.
        If data = "관리자" Then
            sql = "Select id, fsido, fschool, fup_name, fup_date, fcham1, fjun2, fhit From tb_tc_data Where fgrade = '" & 쿼리값(ComboBox1.Text) & "' order by fhit, fup_date desc"
        ElseIf data = "우리학교" Then
            sql = "Select id, fsido, fschool, fup_name, fup_date, fcham1, fjun2, fhit From tb_tc_data Where fsido = '" & 쿼리값(조회시도명) & "' And fschool = '" & 쿼리값(조회학교명) & "' And fgrade = '" & 쿼리값(조회학년) & "' And fsub = '" & 쿼리값(조회과목) & "' And fso = '" & 쿼리값(조회소단원) & "' And fjok = '" & 쿼리값(조회쪽수) & "' order by fhit desc, fup_date desc"
        ElseIf data = "모든" Then
            sql = "Select id, fsido, fschool, fup_name, fup_date, fcham1, fjun2, fhit From tb_tc_data Where fgrade = '" & 쿼리값(조회학년) & "' And fsub = '" & 쿼리값(조회과목) & "' And fso = '" & 쿼리값(조회소단원) & "' And fjok = '" & 쿼리값(조회쪽수) & "' And ffirst <> 'n' order by fhit desc, fup_date desc"
        ElseIf data = "타학교" Then
            sql = "Select id, fsido, fschool, fup_name, fup_date, fcham1, fjun2, fhit From tb_tc_data Where fsido <> '" & 쿼리값(조회시도명) & "' And fschool <> '" & 쿼리값(조회학교명) & "' And fgrade = '" & 쿼리값(조회학년) & "' And fsub = '" & 쿼리값(조회과목) & "' And fso = '" & 쿼리값(조회소단원) & "' And fjok = '" & 쿼리값(조회쪽수) & "' And fonly = 'n' order by fhit desc, fup_date desc"
        End If

        ' Row 0 stays as the header, so data rows start at index 1. This is why the click handler
        ' and Button_03 both begin at row 1.
        Fp1.ActiveSheet.RowCount = 1

        Dim i As Integer = 0

        m_MySql.Close()

        If m_MySql.ExecuteRead(sql) Then
            Do While m_MySql.ReadNext
                ' Each record adds one row and advances i, so i always equals the index of the row
                ' just added.
                Fp1.ActiveSheet.RowCount += 1
                i += 1
                조회디비아이디 = Val(m_MySql.Read(0))
                조회시도명 = m_MySql.Read(1)
                조회학교명 = m_MySql.Read(2)
                조회올린사람 = m_MySql.Read(3)
                조회올린시간 = m_MySql.Read(4)
                조회수업안내 = m_MySql.Read(5)
                조회준비물 = m_MySql.Read(6)
                조회적용횟수 = Val(m_MySql.Read(7))

                '조회한게 동학년 공유매칭(우리학교)이면 타학교가 배제된걸 리턴
                '전국매칭이면 타학교가 리턴 단 전국인데 학년과목이 우리학교에 있다고 판단하면 동학년이 리턴
                '이 판단은 db에서 하게돼어있어서 만약 하지않으면 앱의 완성도가 떨어진다.
                If 투클수업동학년만 = False Then '전국매칭
                    Dim temp As String = Val(m_MySql.Read(8))
                    If temp = "y" And 시도명 = 조회시도명 And 학교명 = 조회학교명 Then
                        '전국내용인데 자기학교에 있는경우 db에서 막는걸 권장
                    End If
                Else 'True경우는 우리학교만해당인 경우 분석할필요없이 리턴
                End If

                ' Column 0 keeps the record id in its Tag and shows the use count as its text.
                ' Button_03 reads both values back to update fhit. Column 2 is never filled here.
                Fp1.ActiveSheet.Cells(i, 0).Tag = 조회디비아이디
                Fp1.ActiveSheet.Cells(i, 0).Text = 조회적용횟수
                Fp1.ActiveSheet.Cells(i, 1).Text = 조회수업안내
                Fp1.ActiveSheet.Cells(i, 3).Text = 조회준비물
                Fp1.ActiveSheet.Cells(i, 4).Text = 조회올린시간
                Fp1.ActiveSheet.Cells(i, 5).Text = 조회학교명
                Fp1.ActiveSheet.Cells(i, 6).Text = 조회올린사람
                ' The row height follows its wrapped content, plus 10 pixels of padding.
                Fp1.ActiveSheet.Rows(i).Height = Fp1.ActiveSheet.Rows(i).GetPreferredHeight() + 10
            Loop
        Else
            MsgBox("조회실패")
        End If
        '우리학교분 리턴 후 전체에서 우리학교에서는 안조회된 나머지 조회
        If data = "모든" Then '기존결과를 유지한채 배제된 타학교결과를 연속 출력한다.
            ' The global 조회시도명 and 조회학교명 now hold the values from the last record read, so this
            ' query filters on the user's own 시도명 and 학교명. It appends records from other provinces
            ' and schools with fonly = 'n' after the rows already listed, because i keeps counting
            ' from the first query.
            sql = "Select id, fsido, fschool, fup_name, fup_date, fcham1, fjun2, fhit From tb_tc_data Where fsido <> '" & 쿼리값(시도명) & "' And fschool <> '" & 쿼리값(학교명) & "' And fgrade = '" & 쿼리값(조회학년) & "' And fsub = '" & 쿼리값(조회과목) & "' And fso = '" & 쿼리값(조회소단원) & "' And fjok = '" & 쿼리값(조회쪽수) & "' And fonly = 'n' order by fhit desc, fup_date desc"
            m_MySql.Close()
            If m_MySql.ExecuteRead(sql) Then
                Do While m_MySql.ReadNext
                    Fp1.ActiveSheet.RowCount += 1
                    i += 1
                    조회디비아이디 = Val(m_MySql.Read(0))
                    조회시도명 = m_MySql.Read(1)
                    조회학교명 = m_MySql.Read(2)
                    조회올린사람 = m_MySql.Read(3)
                    조회올린시간 = m_MySql.Read(4)
                    조회수업안내 = m_MySql.Read(5)
                    조회준비물 = m_MySql.Read(6)
                    조회적용횟수 = Val(m_MySql.Read(7))
                    Fp1.ActiveSheet.Cells(i, 0).Tag = 조회디비아이디
                    Fp1.ActiveSheet.Cells(i, 0).Text = 조회적용횟수
                    Fp1.ActiveSheet.Cells(i, 1).Text = 조회수업안내
                    Fp1.ActiveSheet.Cells(i, 3).Text = 조회준비물
                    Fp1.ActiveSheet.Cells(i, 4).Text = 조회올린시간
                    Fp1.ActiveSheet.Cells(i, 5).Text = 조회학교명
                    Fp1.ActiveSheet.Cells(i, 6).Text = 조회올린사람
                    Fp1.ActiveSheet.Rows(i).Height = Fp1.ActiveSheet.Rows(i).GetPreferredHeight() + 10
                Loop
            Else
                MsgBox("조회실패")
            End If

        End If


        ' Exit ends the connection opened at the start of this method.
        m_MySql.Exit()
    End Sub


    Private Sub Button_03_Click(sender As Object, e As EventArgs) Handles Button_03.Click
        ' The guide goes into column 12 at row 조회수업안내로우 and the materials one row below it.
        Form_1Tc.Fp1.ActiveSheet.Cells(조회수업안내로우, 12).Text = Rich1.Text
        Form_1Tc.Fp1.ActiveSheet.Cells(조회수업안내로우 + 1, 12).Text = Rich2.Text

        Dim b_MySql As New Class_MySql

        If b_MySql.Connect Then
            IsConnect = True
        Else
            IsConnect = False
            ShowMessageBox("투게더", "데이터베이스 연결실패", True, "")
        End If

        b_MySql.Close()

        Dim 신규등록 As Boolean = False

        Dim 우리학교등록 As Boolean = False

        ' Row 0 is the header, so RowCount - 1 is the number of data rows.
        Dim 일치소단원데이터수 As Integer = Fp1.ActiveSheet.RowCount - 1

        For i As Integer = 1 To 일치소단원데이터수

            Dim 조회_수업안내 As String = Fp1.ActiveSheet.Cells(i, 1).Text
            Dim 조회_준비물 As String = Fp1.ActiveSheet.Cells(i, 3).Text

            ' This flag is set only when the row from this school matches both texts.
            If Fp1.ActiveSheet.Cells(i, 5).Text = 학교명 And Rich1.Text = 조회_수업안내 And Rich2.Text = 조회_준비물 Then
                우리학교등록 = True
            End If

            '조회한데이터중 일치된 내용이 있으면
            If Rich1.Text = 조회_수업안내 And Rich2.Text = 조회_준비물 Then
                신규등록 = True '이미 디비에있는 내용등록이므로 다시 디비저장할필요가없다.
                조회디비아이디 = Fp1.ActiveSheet.Cells(i, 0).Tag
                ' The new count is the cell's shown count plus one. For example, a cell showing 3
                ' sets fhit = 4 for the id kept in the Tag.
                Dim 적용수 As Integer = Val(Fp1.ActiveSheet.Cells(i, 0).Text) + 1
                sql = "Update tb_tc_data set"
                sql &= " fhit = " & 적용수

                sql &= " Where id = " & Val(조회디비아이디)
                b_MySql.Close()


                If b_MySql.Execute(sql) Then
                Else
                    MsgBox("업데이트실패")
                End If

                ' Only the first row whose guide and materials both match is counted. 우리학교등록 can
                ' only become True on a matching row, so it ends up True only when that first
                ' match comes from this school.
                Exit For
            Else
                신규등록 = False
                ' A row with both texts empty ends the scan early.
                If 조회_수업안내 = "" And 조회_준비물 = "" Then Exit For
            End If

        Next

        공유저장방법 = ""
        ' 신규등록 reflects only the last row compared, because every non-matching row resets it to
        ' False. An empty grid skips the loop, leaving 신규등록 False, so the result is "새로등록".
        If 신규등록 = False Then
            공유저장방법 = "새로등록"
        Else
            ' This branch runs only when a match was found. It is "우리학교" when the matched record
            ' belongs to this school and "중복자료" when it came from another school.
            If 우리학교등록 = False Then
                공유저장방법 = "중복자료"
            Else
                공유저장방법 = "우리학교"
            End If
        End If

        b_MySql.Exit()

        ' Setting DialogResult closes a modal dialog and returns OK, and the caller can then read
        ' 공유저장방법.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button_01_Click(sender As Object, e As EventArgs) Handles Button_01.Click
        Me.Close()
    End Sub

    Private Sub Grid_01_DragEnter(sender As Object, e As DragEventArgs)
        If e.Data.GetDataPresent(DataFormats.FileDrop) = True Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        ' Hiding leaves the form and its loaded rows in place, whereas Button_01 closes it and
        ' FormClosing then disposes it.
        Me.Visible = False
    End Sub


    Private Sub Fp1_CellClick(sender As Object, e As CellClickEventArgs) Handles Fp1.CellClick
        ' A click on the header row only records the row index and leaves the rich boxes and the
        ' selected id unchanged.
        If e.Row > 0 Then
            Rich1.Text = Fp1.ActiveSheet.Cells(e.Row, 1).Text
            Rich2.Text = Fp1.ActiveSheet.Cells(e.Row, 3).Text
            사용자선택로우 = e.Row
            사용자선택아이디 = Fp1.ActiveSheet.Cells(e.Row, 0).Tag
        Else
            사용자선택로우 = e.Row
        End If
    End Sub

    Private Sub RichTextBox_LinkClicked(ByVal sender As Object, ByVal e As LinkClickedEventArgs) Handles Rich1.LinkClicked

        Try
            ' Any navigation still running in the main window's WebView2 is stopped before the
            ' clicked link is opened there.
            Form_1Tc.WebE.CoreWebView2.Stop()
            Dim url As String = Trim(e.LinkText)
            If Mid(url, 1, 4) <> "http" Then
                url = "http://" & url
            End If
            Form_1Tc.WebE.CoreWebView2.Navigate(url)
        Catch ex As Exception
            MsgBox("링크연결 실패")
            Exit Sub
        End Try

    End Sub

End Class
