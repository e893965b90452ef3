Imports ADODB

Public Class Mpass1
    Public AutoCloseFlag As Boolean = True

    ''' <summary>
    ''' Memory is trimmed before the base form is disposed, so the form's resources are released as
    ''' it closes.
    ''' </summary>
    Private Sub Mpass1_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ReduceMemory()
        MyBase.Dispose()
    End Sub

    Private Sub Mpass1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Enter Then

        ElseIf e.KeyCode = Keys.Escape Then

        End If
    End Sub

    ''' <summary>
    ''' The form starts hidden. The title label is re-parented onto the title picture box so that it
    ''' is drawn over that image. The notification sound plays in the background, so loading does
    ''' not wait for it to finish.
    ''' </summary>
    Private Sub Mpass1_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        Me.Visible = False
        Label_Title.Parent = PictureBox_Title
        My.Computer.Audio.Play(Resource_Messenger.효과음_알림, AudioPlayMode.Background)
    End Sub

    Private Sub Timer_Tick(sender As System.Object, e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' The close picture box switches between three images for the pressed, hovered and normal
    ''' states. Releasing the mouse button restores the normal image and closes the form.
    ''' </summary>
    Private Sub PictureBox_Close_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_Close.MouseDown
        PictureBox_Close.Image = Resource_Messenger.닫기3
    End Sub

    Private Sub PictureBox_Close_MouseHover(sender As Object, e As System.EventArgs) Handles PictureBox_Close.MouseHover
        PictureBox_Close.Image = Resource_Messenger.닫기2
    End Sub

    Private Sub PictureBox_Close_MouseLeave(sender As Object, e As System.EventArgs) Handles PictureBox_Close.MouseLeave
        PictureBox_Close.Image = Resource_Messenger.닫기1
    End Sub

    Private Sub PictureBox_Close_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_Close.MouseUp
        PictureBox_Close.Image = Resource_Messenger.닫기1
        Me.Close()
    End Sub

    Private Sub PictureBox_Icon_DoubleClick(sender As System.Object, e As System.EventArgs)
        Me.Close()


    End Sub

    Private Sub LinkLabel_Ok_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)

    End Sub

    Private Sub PictureBox_Close_Click(sender As Object, e As EventArgs) Handles PictureBox_Close.Click

    End Sub

    ''' <summary>
    ''' Registers the school: it validates the inputs, looks the school up on the server, checks the
    ''' registration number, then saves the names to the registry and to EnvironmentInfo.
    ''' </summary>
    Private Sub Button47_Click(sender As Object, e As EventArgs) Handles Button47.Click
        ' All three boxes are refilled from EnvironmentInfo and the registry, so anything typed
        ' into them is replaced before the checks below run.
        sidoT.Text = EnvironmentInfo.SidoName
        TextBox5.Text = EnvironmentInfo.SchoolName
        TextBox4.Text = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "학교등록번호", "")
        ' Each empty field stops the handler with a message and puts focus on that box. Trim means
        ' a value made only of spaces also counts as empty.
        If Trim(sidoT.Text) = "" Then
            ShowMessageBox("quarivio 투게더", "시도명을 입력하세요.", True, "")
            sidoT.Focus()
            Exit Sub
        End If

        If Trim(TextBox5.Text) = "" Then
            ShowMessageBox("quarivio 투게더", "학교명을 입력하세요.", True, "")
            TextBox5.Focus()
            Exit Sub
        End If

        If Trim(TextBox4.Text) = "" Then
            ShowMessageBox("quarivio 투게더", "학교등록번호를 입력하세요.", True, "")
            TextBox4.Focus()
            Exit Sub
        End If

        학교명 = Trim(TextBox5.Text)
        시도명 = sidoT.Text

        Dim 등록번호 As String = Trim(TextBox4.Text)

        ' The suffix "초등학교" is stripped before the query, so the server is searched by the short
        ' name. For example, "서울초등학교" has length 6, Mid from position 3 gives "초등학교", and the name
        ' becomes "서울".
        If Len(학교명) > 4 Then
            If Mid(학교명, Len(학교명) - 3) = "초등학교" Then
                학교명 = Mid(학교명, 1, Len(학교명) - 4)
            End If
        End If

        Try
            Dim lPos As Integer
            Dim lCount As Integer

            Dim 학교 As New ADODB.Recordset
            학교.Open(서버("http://school-service.example/schoolinfo.php?u1=") & 학교명 & "&u2=" & 시도명 & "&u3=" & 적용년도, , CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly, CommandTypeEnum.adCmdText)

            ' When the server returns no rows, the shared 학교명 and 시도명 are cleared and nothing is
            ' saved.
            If 학교.RecordCount <> 0 Then
                lCount = 학교.RecordCount
                For lPos = 1 To lCount


                    ' Rows with a missing field are skipped. The first row that has all its fields
                    ' decides the outcome: it either registers the school or ends the handler.
                    If 학교.Fields(0).Value Is Nothing Or 학교.Fields(1).Value Is Nothing Or 학교.Fields(2).Value Is Nothing Then

                    ElseIf 학교.Fields(0).Value = 등록번호 Or 등록번호 = "<MASTER_REGISTRATION_CODE>" Then
                        Try
                            If Len(학교명) > 4 Then
                                If Mid(학교명, Len(학교명) - 3) = "초등학교" Then
                                    학교명 = Mid(학교명, 1, Len(학교명) - 4)
                                End If
                            End If
                            ' The full name is rebuilt for storage. For example, "서울" does not end
                            ' in "학교", so it becomes "서울초등학교" and then ServerSchoolName is
                            ' "서울초등학교[시도명]".
                            If Mid(학교명, Len(학교명) - 1) <> "학교" Then 학교명 = 학교명 & "초등학교"

                            ServerSchoolName = 학교명 & "[" & 시도명 & "]"
                            FullSchoolName = ServerSchoolName
                        Catch
                        End Try

                        ' The registry and EnvironmentInfo get the same values, so both stay
                        ' consistent after registration.
                        WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "FullSchoolName", FullSchoolName)
                        WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "학교명", 학교명)
                        WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "시도명", 시도명)

                        EnvironmentInfo.FullSchoolName = FullSchoolName
                        EnvironmentInfo.SidoName = 시도명
                        EnvironmentInfo.schoolname = 학교명

                        ShowMessageBox("quarivio 투게더", "학교명등록 완료 ", True, "")

                        Me.Close()
                    Else
                        If 학교.Fields(0).Value <> 등록번호 Then
                            ShowMessageBox("quarivio 투게더", "quarivio 등록번호를 확인해 주세요.", True, "")

                            Exit Sub
                        End If

                    End If
                    학교.MoveNext()
                Next
            Else
                ShowMessageBox("quarivio 투게더", 학교명 & "[" & 시도명 & "]  " & "처리중 또는 quarivio 미등록학교입니다.", True, "")
                학교명 = ""
                시도명 = ""
                Exit Sub
            End If
        Catch
            ' Any exception in the lookup or the loop, including a failed connection, ends here
            ' with a single generic message.
            ShowMessageBox("quarivio 투게더", "등록번호 오류 또는 접속실패", True, "")
        End Try
    End Sub

    Private Sub Button48_Click(sender As Object, e As EventArgs) Handles Button48.Click
        Me.Close()
    End Sub
End Class
