Imports System.IO
Imports Microsoft.Web.WebView2.WinForms
Imports Microsoft.Web.WebView2.Core

Namespace Forms
''' <summary>
''' WebView2 팝업 창. 사이트에 로그인해서 목적지 URL 표시.
''' </summary>
Public Class HomeWebForm
    ''' <summary>이후 이동할 목적지 URL</summary>
    Private ReadOnly _go As String

    Public Sub New(제목 As String, go As String)
        InitializeComponent()
        Me.Text = 제목
        lblTitle.Text = 제목
        _go = go
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Any failure here, including a missing WebView2 runtime, falls to the Catch, which opens the
    ''' system browser and closes this form.
    ''' </summary>
    Private Async Sub HomeWebForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            ' WebView2 사용자 데이터 폴더
            Dim tempDir As String = Path.Combine(Path.GetTempPath(), "EasyEduWebView2")
            Dim env As CoreWebView2Environment =
                Await CoreWebView2Environment.CreateAsync(Nothing, tempDir, Nothing)
            ' CoreWebView2 stays Nothing until this await completes, so Navigate must come after
            ' it.
            Await webView.EnsureCoreWebView2Async(env)

            ' 토큰이 있으면 자동 로그인, 없으면 학교 로그인 폼
            Dim targetUrl As String = ""
            Dim token As String = Services.HomepageLogin.토큰받기()
            If token <> "" Then
                ' _go is escaped so its own query characters stay inside the go parameter.
                targetUrl = "https://school-portal.example/ez_login.php?t=" & token & "&go=" & Uri.EscapeDataString(_go)
            Else
                targetUrl = "https://school-portal.example/school_login_form.php?url=" & Uri.EscapeDataString(_go)
                If Services.HomepageLogin.우리지역 <> "" Then
                    targetUrl = targetUrl & "&area=" & Uri.EscapeDataString(Services.HomepageLogin.우리지역)
                End If
                If Services.HomepageLogin.우리학교짧게 <> "" Then
                    targetUrl = targetUrl & "&school=" & Uri.EscapeDataString(Services.HomepageLogin.우리학교짧게)
                End If
            End If
            webView.CoreWebView2.Navigate(targetUrl)

        Catch ex As Exception
            ' WebView2 런타임 없는 PC (학생 전용 PC 등) → 브라우저로 열기
            Try
                ' If the browser also fails to open, the user is told that nothing opened.
                Services.HomepageLogin.열기(_go)
                Utils.EduMsg.Show(Me, "이 컴퓨터에서는 안에서 못 열어 브라우저로 열었습니다.", Me.Text)
            Catch ex2 As Exception
                Utils.EduMsg.Show(Me, "페이지를 열지 못했습니다: " & ex2.Message, Me.Text)
            End Try
            Me.Close()
        End Try
    End Sub
End Class
End Namespace
