' Shows a captured exception message in a borderless, always-on-top dialog, saves that message to
' a timestamped text file, and matches its text against known error patterns to show a fix hint.
' Load copies the public ExceptionMessage into the main text box and writes the file; Shown then
' reads that text box and the title to pick a hint, which may also send part of the message
' through Class_Sms. Custom picture boxes stand in for the minimize, maximize and close buttons,
' and WindowFormState tracks maximize so their images stay in step. Closing the form ends the
' whole application, and clicking the close button first sends a report.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Public Class Form_Exception

    Private Delegate Sub xResult(Data As String)

    Private WithEvents Sms As New Class_Sms

    ''' <summary>
    ''' Invoke runs Msg through the _Result delegate on the form's UI thread and waits for it to
    ''' return, so results raised by Sms can touch controls here.
    ''' </summary>
    Private Sub Sms_xResult(Data As String) Handles Sms.xResult
        Invoke(_Result, Data)
    End Sub

    Private ReadOnly _Result As xResult = AddressOf Msg

    Private Sub Msg(Data As String)


    End Sub


    Protected Overrides ReadOnly Property CreateParams As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            '윈도우 테두리 없앤상태에서 가로,세로크기조절이 가능
            cp.Style = cp.Style Or &H20000   '가로.세로 사이즈 조절이 가능
            cp.ClassStyle = cp.ClassStyle Or &H20000    '창에 대한 그림자 효과

            Return (cp)
        End Get
    End Property

    ''' <summary>
    ''' End stops the whole process, so closing this dialog always ends the application, not just
    ''' the form.
    ''' </summary>
    Private Sub Form_Exception_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ReduceMemory()
        Dispose()
        End
    End Sub

    Private Sub Form_Exception_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Close()
        End If
    End Sub

    ''' <summary>
    ''' Must be set before the form is shown, because Load copies it into RichTextBox once.
    ''' </summary>
    Public ExceptionMessage As String
    ''' <summary>
    ''' True only while the form is maximized through the custom maximize button; Resize clears it
    ''' and the maximize handlers flip it.
    ''' </summary>
    Private WindowFormState As Boolean = False
    Private Sub Form_Exception_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim Path As String = My.Application.Info.DirectoryPath
        TopMost = True
        ' Making the label a child of the title picture box keeps it drawn on top of the title
        ' image.
        Label_Title.Parent = PictureBox_Title
        RichTextBox.Text = ExceptionMessage
        Try

            '파일(폴더)생성
            My.Computer.FileSystem.CreateDirectory(Path & ".\Exception")
            ' The name carries a 14-digit stamp from year to second, so two failures in the same
            ' second share one file and FileMode.Create overwrites the first.
            Dim fsw As New IO.FileStream(Path & ".\Exception\exc." & Format(Now, "yyyyMMddHHmmss") & ".Txt", IO.FileMode.Create, IO.FileAccess.ReadWrite)
            Dim bw As New IO.BinaryWriter(fsw)
            bw.Seek(0, IO.SeekOrigin.Begin)
            ' Writes the raw bytes of the system default code page with no length prefix, so the
            ' file reads as plain text.
            bw.Write(System.Text.Encoding.Default.GetBytes(ExceptionMessage))
            fsw.Close()

        Catch ex As Exception

        End Try

    End Sub

    '창최소화 버튼
    Private Sub PictureBox_Min_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox_Min.MouseDown
        ' Each button cycles three images: 1 at rest or after leaving, 2 on hover, 3 while
        ' pressed.
        PictureBox_Min.Image = Resource_Messenger.최소화3
    End Sub
    Private Sub PictureBox_Min_MouseHover(sender As Object, e As EventArgs) Handles PictureBox_Min.MouseHover
        PictureBox_Min.Image = Resource_Messenger.최소화2
    End Sub
    Private Sub PictureBox_Min_MouseLeave(sender As Object, e As EventArgs) Handles PictureBox_Min.MouseLeave
        PictureBox_Min.Image = Resource_Messenger.최소화1
    End Sub
    Private Sub PictureBox_Min_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox_Min.MouseUp
        PictureBox_Min.Image = Resource_Messenger.최소화1
        WindowState = FormWindowState.Minimized
    End Sub

    '창최대화 버튼
    Private Sub PictureBox_Max_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox_Max.MouseDown
        ' The image follows WindowFormState so a maximized form shows the restore icon instead of
        ' the maximize icon.
        If WindowFormState = True Then
            PictureBox_Max.Image = Resource_Messenger.이전크기3
        Else
            PictureBox_Max.Image = Resource_Messenger.최대화3
        End If
    End Sub
    Private Sub PictureBox_Max_MouseHover(sender As Object, e As EventArgs) Handles PictureBox_Max.MouseHover
        If WindowFormState = True Then
            PictureBox_Max.Image = Resource_Messenger.이전크기2
        Else
            PictureBox_Max.Image = Resource_Messenger.최대화2
        End If
    End Sub
    Private Sub PictureBox_Max_MouseLeave(sender As Object, e As EventArgs) Handles PictureBox_Max.MouseLeave
        If WindowFormState = True Then
            PictureBox_Max.Image = Resource_Messenger.이전크기1
        Else
            PictureBox_Max.Image = Resource_Messenger.최대화1
        End If

    End Sub
    Private Sub PictureBox_Max_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox_Max.MouseUp
        If WindowFormState = True Then
            PictureBox_Max.Image = Resource_Messenger.최대화1
            ToolTip1.SetToolTip(PictureBox_Max, "크게")

            ' Setting WindowState raises Resize while the flag is still True, which resets the
            ' icon and tooltip; the next line then keeps the flag False.
            WindowState = FormWindowState.Normal
            WindowFormState = False
        Else
            PictureBox_Max.Image = Resource_Messenger.이전크기1
            ToolTip1.SetToolTip(PictureBox_Max, "이전크기로")
            ' WindowState changes before the flag is set, so the Resize this raises sees False and
            ' does not undo the maximize state.
            WindowState = FormWindowState.Maximized
            WindowFormState = True
        End If

    End Sub

    '폼크기 변화되면
    Private Sub Form_Exception_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        ' Any size change, such as a drag from the resize grip, counts as leaving the custom
        ' maximized state.
        If WindowFormState = True Then
            WindowFormState = False
            PictureBox_Max.Image = Resource_Messenger.최대화1
            ToolTip1.SetToolTip(PictureBox_Max, "크게")
        End If
    End Sub

    Private Sub Label_Title_DoubleClick(sender As Object, e As EventArgs) Handles Label_Title.DoubleClick
        ' The maximize handler never reads its arguments, so a title double-click toggles maximize
        ' just like the button.
        PictureBox_Max_MouseUp(sender, e)
    End Sub
    Private Sub Label_Title_MouseMove(sender As Object, e As MouseEventArgs) Handles Label_Title.MouseMove
        If e.Button = MouseButtons.Left Then
            ' Only runs while the left button is held, so a plain hover over the title does
            ' nothing.
            ControlDrag(Handle)
        End If

    End Sub
    Private Sub PictureBox_Title_DoubleClick(sender As Object, e As EventArgs) Handles PictureBox_Title.DoubleClick
        PictureBox_Max_MouseUp(sender, e)
    End Sub
    Private Sub PictureBox_Title_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox_Title.MouseMove
        If e.Button = MouseButtons.Left Then
            ControlDrag(Handle)
        End If
    End Sub

    '창닫기버튼
    Private Sub PictureBox_Close_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox_Close.MouseDown
        PictureBox_Close.Image = Resource_Messenger.닫기3
    End Sub
    Private Sub PictureBox_Close_MouseHover(sender As Object, e As EventArgs) Handles PictureBox_Close.MouseHover
        PictureBox_Close.Image = Resource_Messenger.닫기2
    End Sub
    Private Sub PictureBox_Close_MouseLeave(sender As Object, e As EventArgs) Handles PictureBox_Close.MouseLeave
        PictureBox_Close.Image = Resource_Messenger.닫기1
    End Sub
    Private Sub PictureBox_Close_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox_Close.MouseUp
        PictureBox_Close.Image = Resource_Messenger.닫기1
        ' Closes only if the button is released inside the picture box, so dragging off it
        ' cancels; a Nothing argument skips that test.
        If e Is Nothing OrElse PictureBox_Close.ClientRectangle.Contains(e.Location) Then Close()
    End Sub

    '크기조절
    Private Sub PictureBox_Resize_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox_Resize.MouseMove
        If e.Button = MouseButtons.Left Then
            ControlResize(Handle)
        End If
    End Sub

    ''' <summary>
    ''' Builds a one-line report from the exception text and sends it through Sms with the title
    ''' text.
    ''' </summary>
    Private Sub smssend()
        '메모에 입력된 데이터

        Dim memoText As String = Replace(Trim(RichTextBox.Text), """", "''")
        Dim firstPart As String
        ' Only the first 400 characters of the cleaned text go into the report.
        firstPart = Mid(memoText, 1, 400)
        Dim secondPart As String
        secondPart = Mid(memoText, 400, 400)


        ' The prefix joins the TextBox1 text, 학교명, 시도명 in parentheses, 내아이디, and Myverdate from
        ' its 13th character to the end, ahead of the message text.
        firstPart = ("알리미_") & TextBox1.Text & "  " & 학교명 & "(" & 시도명 & ") " & 내아이디 & " " & Mid(Myverdate, 13) & firstPart

        Sms.SendSocket("", "", firstPart, " ", Label_Title.Text)
    End Sub


    ''' <summary>
    ''' WinForms raises Click before MouseUp on a control, so the report is sent before the MouseUp
    ''' handler closes the form and ends the process.
    ''' </summary>
    Private Sub PictureBox_Close_Click(sender As Object, e As EventArgs) Handles PictureBox_Close.Click

        smssend()

    End Sub

    Private Sub Form_Exception_Shown(sender As Object, e As EventArgs) Handles Me.Shown


        ' Branches are tested in order and only the first match runs; only the RPC, INTEROP.HCELL
        ' and SYSTEM.DRAWING tests ignore case, the rest match exact text.
        If InStr(UCase(RichTextBox.Text), "RPC") > 0 Then
            Label4.Visible = True
            RichTextBox1.Visible = True
            RichTextBox1.Text = "  오류 해결방법 :  010-1234-5678 으로 연락주세요. 감사합니다. "
        ElseIf InStr(RichTextBox.Text, "내 문서") > 0 And InStr(RichTextBox.Text, "특수") > 0 Then

            Label4.Visible = True
            RichTextBox1.Visible = True
            RichTextBox1.Text = "원인 : 윈도우 특수디렉터리 내문서 폴더 기능 상실"
            RichTextBox1.Text = RichTextBox1.Text & vbCrLf & "해결 방법 : 제어판 - 사용자계정 - 다른계정관리 - 새사용자 추가하시고 사용하시면 됩니다."

        ElseIf InStr(RichTextBox.Text, "클래스가 등록되지") > 0 Then

            Label4.Visible = True
            RichTextBox1.Visible = True
            RichTextBox1.Text = "원인 : 한글 클래스 등록오류"
            RichTextBox1.Text = RichTextBox1.Text & vbCrLf & "해결 방법 : 시작 - 한글과컴퓨터 -  한컴기본설정 - 기본설정 으로 세팅합니다."
            RichTextBox1.Text = RichTextBox1.Text & vbCrLf & "   그래도 안되면 한글 재설치"
            RichTextBox1.Text = RichTextBox1.Text & vbCrLf & "   그래도 안되면 투게더 재설치"
            ' MsgBox blocks until dismissed, so both helper programs start only after the user
            ' answers.
            MsgBox("한글클레스를 등록합니다. 그래도 안되면 한글을 재설치 하시기 바랍니다.")
            Process.Start(Application.StartupPath & ".\Hwp_Config.exe")
            Process.Start(Application.StartupPath & ".\LanleNix_Resi.exe")
        ElseIf InStr(UCase(RichTextBox.Text), "INTEROP.HCELL") > 0 Then

            Label4.Visible = True
            RichTextBox1.Visible = True
            RichTextBox1.Text = "  오류 해결방법 :  홈페이지 자료실 '한셀오류관련 해결방법안내'를 참고하세요. 감사합니다."
        ElseIf InStr(RichTextBox.Text, "개체 참조") > 0 And InStr(RichTextBox.Text, "cell_Load") > 0 Then
            Label4.Visible = True
            RichTextBox1.Visible = True
            RichTextBox1.Text = "  오류 해결방법 :  홈페이지 자료실 '한셀오류관련 해결방법안내'를 참고하세요. 감사합니다."

        ElseIf InStr(UCase(Label_Title.Text), "SYSTEM.DRAWING") > 0 And InStr(RichTextBox.Text, "Regular") = 0 Then
            Label4.Visible = True
            RichTextBox1.Visible = True
            ' Lets pending UI messages run so the newly shown hint controls can paint before their
            ' text is set.
            System.Windows.Forms.Application.DoEvents()
            RichTextBox1.Text = "  오류 해결방법 1 : 우측아래 투게더시스템 재설치 버튼을 눌러 주세요. 감사합니다."
            RichTextBox1.Text = RichTextBox1.Text & vbCrLf & "  오류 해결방법 2 : 홈페이지 자료실에  '투게더 system.drawing 오류 나올때' 를 참고하세요 "
        ElseIf InStr(UCase(Label_Title.Text), "SYSTEM.DRAWING") > 0 And InStr(RichTextBox.Text, "Regular") > 0 Then
            Label4.Visible = True
            RichTextBox1.Visible = True
            RichTextBox1.Text = "  오류 해결방법 1 : 홈페이지 자료실에  '투게더 system.drawing 오류 나올때' 를 참고하세요 "
            RichTextBox1.Text = RichTextBox1.Text & vbCrLf & "  오류 해결방법 2 : 010-1234-5678 으로 연락주세요. 감사합니다."

            '메모에 입력된 데이터

            Dim memoText As String = Replace(Trim(RichTextBox.Text), """", "''")
            Dim messagePart As String
            ' Sends 400 characters starting at character 370 of the cleaned message; a message of
            ' 300 characters yields no text to send.
            messagePart = Mid(memoText, 370, 400)

            Sms.SendSocket("", "", messagePart, " ", Label_Title.Text)

        ElseIf InStr(Label_Title.Text, "LanlenixTogether_exe") > 0 And Trim(RichTextBox1.Text) = "" Then
            Label4.Visible = True
            RichTextBox1.Visible = True
            RichTextBox1.Text = "  오류 해결방법 1 : 우측아래 투게더시스템 재설치 버튼을 눌러 주세요. 감사합니다."
        ElseIf InStr(RichTextBox.Text, "외부 구성 요소") > 0 And InStr(RichTextBox.Text, "Throw") > 0 Then
            Label4.Visible = True
            RichTextBox1.Visible = True
            RichTextBox1.Text = "  오류 해결방법 :  010-1234-5678 으로 연락주세요. 감사합니다."
        ElseIf InStr(RichTextBox.Text, "지정된 파일을") > 0 And InStr(RichTextBox.Text, "FarPoint") > 0 Then
            Label4.Visible = True
            RichTextBox1.Visible = True
            RichTextBox1.Text = "  오류 해결방법 : 우측아래 투게더시스템 재설치 버튼을 눌러 주세요. 감사합니다."
        ElseIf InStr(RichTextBox.Text, "지정된 파일을") > 0 And InStr(RichTextBox.Text, "Spire") > 0 Then
            Label4.Visible = True
            RichTextBox1.Visible = True
            RichTextBox1.Text = "  오류 해결방법 : 우측아래 투게더시스템 재설치 버튼을 눌러 주세요. 감사합니다."
        ElseIf InStr(Label_Title.Text, "Windows.Forms") > 0 Then
            Label4.Visible = True
            RichTextBox1.Visible = True
            RichTextBox1.Text = "  오류 해결방법 1 : 우측아래 투게더시스템 재설치 버튼을 눌러 주세요. 감사합니다."
            RichTextBox1.Text = RichTextBox1.Text & vbCrLf & "  오류 해결방법 2 : 010-1234-5678 으로 연락주세요. 감사합니다."

        ElseIf InStr(RichTextBox.Text, "지정된 모듈을") > 0 Then
            Label4.Visible = True
            RichTextBox1.Visible = True
            RichTextBox1.Text = "원인 : 한글 클래스 등록오류"
            RichTextBox1.Text = RichTextBox1.Text & vbCrLf & "해결 방법 : 시작 - 한글과컴퓨터 -  한컴기본설정 - 기본설정 으로 세팅합니다."
            RichTextBox1.Text = RichTextBox1.Text & vbCrLf & "   그래도 안되면 한글 재설치"
            MsgBox("한글클레스를 등록합니다. 그래도 안되면 한글을 재설치 하시기 바랍니다.")
            Process.Start(Application.StartupPath & ".\Hwp_Config.exe")
            Process.Start(Application.StartupPath & ".\LanleNix_Resi.exe")
        Else
            ' No pattern matched, so the hint box is hidden; Label4 keeps whatever visibility it
            ' already had.
            RichTextBox1.Visible = False
        End If

    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' Pumping UI messages around Process.Start lets the form repaint before and after the
        ' reinstaller launches.
        Application.DoEvents()
        Process.Start(Application.StartupPath & ".\Together_system.exe")
        Application.DoEvents()
        ' The handler closes at once when given Nothing for its arguments; it closes the form and ends
        ' the process while the reinstaller keeps running.
        PictureBox_Close_MouseUp(Nothing, Nothing)
    End Sub
End Class
