''' <summary>
''' Lets a user recover an account in one of two modes: list masked IDs that match a region, school
''' and name, or send a password-change mail for a given ID. Load fills the inputs from stored
''' registry values and 내메일. The two radio buttons show or hide Label3 and Panel2 and retitle
''' Button48, and Button48_Click reads RadioButton2 to pick its branch. Both branches query
''' g5_member_Lanlenix through Class_Data_Safe at sqlLoginUrl and report through ShowMsgBox. The
''' close picture and CloseButton show Form_Login again before this form closes.
''' </summary>
Public Class Form_FindId

    Public AutoCloseFlag As Boolean = True
    Private Sub Form_FindId_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ReduceMemory()

    End Sub

    Private Sub Form_FindId_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        MyBase.Dispose()
    End Sub

    Private Sub Form_FindId_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.Enter Then
        ElseIf e.KeyCode = Keys.Escape Then
        End If

    End Sub

    Private Sub Form_FindId_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        시도명 = CStr(ReadRegKey("Software\LanlenixInfo\LanlenixTogether", ("시도명"), "경기"))
        학교명 = CStr(ReadRegKey("Software\LanlenixInfo\LanlenixTogether", ("학교명"), "투게더초등학교"))

        ' Reparenting makes the label's position, and any transparent background, relative to the
        ' title picture instead of the form.
        Label_Title.Parent = PictureBox_Title

        ComboBox1.Text = 시도명
        ComboBox2.Text = 학교명

        TextBox1.Text = 내메일

    End Sub

    Private Sub PictureBox_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox_Close.Click
        Form_Login.Show()
        Me.Close()
    End Sub


    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        If RadioButton1.Checked Then
            Label3.Visible = False
            Panel2.Visible = False
            Button48.Text = "아이디 찾기"
        End If
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton2.Checked Then
            Label3.Visible = True
            Panel2.Visible = True
            Button48.Text = "비밀번호 찾기"
        End If
    End Sub

    ''' <summary>
    ''' Doubles backslashes and then single quotes so a value can sit inside a single-quoted SQL
    ''' literal; for example a\b'c becomes a\\b''c.
    ''' </summary>
    Private Shared Function EscapeSqlText(ByVal value As String) As String
        Return Replace(Replace(value, "\", "\\"), "'", "''")
    End Function

    Private Sub Button48_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button48.Click

        Dim Dao As New Class_Data_Safe
        ' TextBox1 must be non-empty in either mode before any query runs.
        If TextBox1.Text = "" Then
            ShowMsgBox("나의 예문관리", "아이디를 입력해 주세요.", False, "")
            Me.TextBox1.Focus()
            Exit Sub
        End If

        ' All spaces are removed, not just the ends, so "North District" is matched as
        ' "NorthDistrict".
        Dim m_area As String = Replace(ComboBox1.Text, " ", "")
        Dim m_school_name As String = Replace(ComboBox2.Text, " ", "")
        Dim m_name As String = Replace(TextBox5.Text, " ", "")

        If RadioButton2.Checked = True Then
            '아이디를 찾아야 한다... 

            Dim m_id As String = ""
            Dim CheckSchoolName As String = ""

            Dim m_email_id As String = Replace(TextBox1.Text, " ", "")


            '1. id존재여부 확인
            sql = "Select * from g5_member_Lanlenix where mb_id ='" & EscapeSqlText(m_email_id) & "' limit 1"

            ' With limit 1 the loop sees at most one row and keeps its column 1; an empty result
            ' means the ID was not found.
            If Dao.ExecuteReadTarget(sql, sqlLoginUrl) Then

                Do While Dao.ReadNext()
                    CheckSchoolName = Dao.Read(1)
                Loop
            End If

            If CheckSchoolName = "" Then
                ShowMsgBox("나의 예문관리", "입력하신 아이디 (" & m_email_id & " )를 찾을 수 없습니다.", False, "")
                Exit Sub
            Else
                ' The mail request goes to common.php under the same base URL as the query.
                Dim PassWordUrl As String = sqlLoginUrl & "common.php"
                Dim ReturnValue As String = SendFindIdEmail(PassWordUrl, m_area, m_school_name, CheckSchoolName, m_email_id)
                '입력한 id로 가야 한다.... 
                Dim sVal() As String = Split(ReturnValue, "@")

                ' A reply containing "Error" counts as failure, and the text after its first "@"
                ' is shown as the reason.
                If InStr(ReturnValue, "Error") <> 0 Then
                    ShowMsgBox("나의 예문관리", "비밀번호 변경 메일 발송실패.[" & sVal(1) & "]", False, "")
                Else
                    ShowMsgBox("나의 예문관리", m_email_id & "로 비밀번호 변경 메일을 전송했습니다. 메일을 확인해 주세요.", False, "")
                End If
            End If

        Else
            '아이디찾기
            Dim m_id As String = ""

            ' This match can return several rows, one per account sharing the area, school and
            ' name.
            sql = "Select * from g5_member_Lanlenix where area='" & EscapeSqlText(m_area) & "' and school_name='" & EscapeSqlText(m_school_name) & "' and mb_name ='" & EscapeSqlText(m_name) & "'"
            sql = "Select * from g5_member_Lanlenix where area='" & EscapeSqlText(m_area) & "' and school_name='" & EscapeSqlText(m_school_name) & "' and mb_name ='" & EscapeSqlText(m_name) & "'"


            If Dao.ExecuteReadTarget(sql, sqlLoginUrl) Then

                Do While Dao.ReadNext()

                    m_id = m_id & System.Text.RegularExpressions.Regex.Replace(Dao.Read(1), "(?<=.{3}).(?=.*@)", "*") & vbNewLine
                Loop

            End If

            ' An empty m_id means no row matched, because every row adds at least a line break.
            If m_id <> "" Then
                ShowMsgBox("나의 예문관리", m_id, False, "")
            Else
                ShowMsgBox("나의 예문관리", "입력하신 정보에 대한 아이디는 존재하지 않습니다.", False, "")
            End If
        End If

    End Sub

    Private Sub Label3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label3.Click

    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click
    End Sub

    Private Sub Label17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label17.Click

    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click

    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Form_Login.Show()
        Me.Close()
    End Sub

    Private Sub PictureBox_Title_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_Title.MouseMove
        ' Holding the left button over the title picture drags the whole window by its handle.
        If e.Button = MouseButtons.Left Then Call ControlDrag(Me.Handle)
    End Sub

End Class
