Imports System.Net

Public Class Form_0Start
    ''' <summary>
    ''' Hides itself and runs the update check, then opens Form_1Start for the registry login ID
    ''' 투게더관리자 or when 알리미로그인여부 is True, and opens Form_Login otherwise.
    ''' </summary>
    Private Sub Form_0Start_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        AutoScaleMode = AutoScaleMode.Dpi

        Call SetProcessDpiAwareness(PROCESS_DPI_AWARENESS.Process_DPI_Unaware)

        Me.Visible = False
        Me.ShowInTaskbar = False
        ' When a newer version is found, 업데이트확인 ends the process, so the routing below only runs
        ' when no update is needed.
        Call 업데이트확인()
        '----------------------------------------------
        Dim LoginID As String = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "LoginID", "")
        If LoginID = "투게더관리자" Then
            Form_1Start.Show()
            Exit Sub
        End If
        If 알리미로그인여부 = True Then Form_1Start.Show() : Exit Sub
        Form_Login.Show()
    End Sub

    Private Sub 업데이트확인()
        Dim Myweb As New WebClient
        Dim MyIntVer As Integer
        Dim MyIntImVer As Integer
        Dim ServerVer As String = ""           '사이트에있는버전
        Dim MyNotice As String = ""           '사이트에있는공지
        Dim MyImNotice As String = ""
        Try
            Application.DoEvents()
            ServerVer = Myweb.DownloadString(서버("http://updates.example/together/ver_al.txt"))
            Application.DoEvents()

            ' An empty version response shows the message and skips the rest of the check.
            If ServerVer.Length <= 0 Then
                ServerVer = ""
                MsgBox("서버버전을 가져올 수 없습니다.")
                Exit Sub
            Else
                ' Val reads the leading number, so a server text of 12 against a local 11 triggers
                ' the update branch.
                MyIntVer = Val(ServerVer)
                MyIntImVer = Val(Myver)

                If MyIntImVer < MyIntVer Then

                    Application.DoEvents()
                    MyNotice = Myweb.DownloadString(서버("http://updates.example/together/informdn_al.txt"))
                    Application.DoEvents()

                    ' A notice starting with no means there is nothing to show.
                    If Mid(MyNotice, 1, 2) <> "no" Then
                        Me.Visible = False
                        Form_inform.안내 = MyNotice
                        Call Form_inform.ShowDialog(Me)
                    End If

                    Me.Close()

                    Application.DoEvents()
                    ' Starts the updater from the startup path, and then End stops this process.
                    Process.Start(Application.StartupPath + ".\TogetherUpdater_Al.exe")
                    Application.DoEvents()

                    End ' 프로그램 종료

                Else
                    Application.DoEvents()
                    ' When up to date, this shows the regular notice unless it starts with no,
                    ' then loads 임시서버.
                    MyImNotice = Myweb.DownloadString(서버("http://updates.example/together/inform_al.txt"))

                    If Mid(MyImNotice, 1, 2) <> "no" Then
                        Form_inform.안내 = MyImNotice
                        Call Form_inform.ShowDialog(Me)
                    End If

                    Application.DoEvents()

                    임시서버 = Myweb.DownloadString(서버("http://updates.example/together/imsi_server.txt"))
                    Application.DoEvents()

                End If
            End If
        Catch

            ' Only a failure before the version text arrived shows a message; later download
            ' errors are silently ignored.
            If ServerVer = "" Then

                MsgBox("서버버전을 가져올 수 없습니다.")


            End If
        End Try
    End Sub

End Class
