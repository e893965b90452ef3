' Handles application events for a single running instance. On a repeat launch it restores and
' focuses the open window, and an argument of "a" reloads several shared settings from the
' registry before calling Form_1Start.조회 again. Unhandled exceptions are shown in a modal
' Form_Exception dialog, and the application keeps running.
Option Explicit On

Imports System.Data.Odbc
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.ApplicationServices
Namespace My
Partial Friend Class MyApplication
    Private Sub MyApplication_StartupNextInstance(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
        Try
            Dim FirstArg As String

            ' The chosen window is restored before the argument is read, so a repeat launch with
            ' no arguments still brings it forward.
            If Form_1Start.Visible = True Then

                With Form_1Start
                    .WindowState = FormWindowState.Normal
                    .Show()
                    .BringToFront()
                    .Activate()
                End With

            Else

                With MainForm
                    .WindowState = FormWindowState.Normal
                    .Show()
                    .BringToFront()
                    .Activate()
                End With

            End If

            ' With no arguments, reading element 0 throws, and the empty Catch ends the handler
            ' quietly.
            FirstArg = e.CommandLine(0)

            ' Mid from position 1 returns the whole string, so only an argument exactly equal to
            ' "a" matches.
            If Mid(FirstArg, 1) = "a" Then

                적용과목 = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "내예문관리과목", "")
                적용학기 = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "이지에듀학기", "1학기")
                대분류 = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "내예문대분류", "")
                중분류창체 = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "내예문창체중분류", "")
                중분류행동 = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "내예문행동중분류", "")
                적용과목2 = "선별"

                ' Every shared value is assigned before 조회 runs.
                Form_1Start.조회()
                Form_1Start.Show()
            End If
        Catch
        End Try

    End Sub

    Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup
        Try


        Catch
        End Try
    End Sub

    Private Sub MyApplication_UnhandledException(sender As Object,
                                             e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
        With Form_Exception

            .ExceptionMessage = e.Exception.ToString
            .Label_Title.Text = "예외 오류 알림 - [" + e.Exception.Source + "]"
            .Text = "예외 오류 알림 - [" + e.Exception.Source + "]"

            .WindowState = FormWindowState.Normal
            ' ShowDialog blocks until the dialog closes, so the two calls after it run only once
            ' it is closed.
            .ShowDialog()
            .BringToFront()
            .Activate()

        End With
        ' Keeps the framework from closing the application after the exception.
        e.ExitApplication = False

    End Sub
End Class

End Namespace
