Imports System.IO
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
''' <summary>
''' HTML 파일을 화면에 보여주고 "한글(HWP) 출력" / "워드(DOCX) 출력" 버튼으로
''' 원본과 동일한 포맷의 파일을 만들어 바로 연다.
''' 양식(HTML/CSS)과 데이터만 정의하면 되고, HWP/DOCX 변환은 호출자가 주입한
''' 콜백(MakeHwp / MakeDocx / RunWeb)에서 처리한다.
''' </summary>
Public Class WeeklyPrintPreviewForm
    ''' <summary>한글(HWP) 출력 파일 생성 콜백. 생성된 파일 경로를 반환한다 ("" 면 실패).</summary>
    Public Property MakeHwp As Func(Of String)

    ''' <summary>워드(DOCX) 출력 파일 생성 콜백. 생성된 파일 경로를 반환한다 ("" 면 실패).</summary>
    Public Property MakeDocx As Func(Of String)

    ''' <summary>웹 출력(실제 프린터/PDF 인쇄) 실행 콜백.</summary>
    Public Property RunWeb As Action

    ''' <summary>양식(HTML/CSS) 설정 화면을 연다. 반환값 = "양식이 바뀌어 미리보기를 새로고침해야 한다"(True).
    ''' 지정하면 푸터에 [양식 설정] 버튼이 표시된다.</summary>
    Public Property OpenStyleConfig As Func(Of Boolean)
        Get
            Return _openStyle
        End Get
        Set(value As Func(Of Boolean))
            _openStyle = value
            Try
                btnStyle.Visible = (value IsNot Nothing)
            Catch
            End Try
        End Set
    End Property
    Private _openStyle As Func(Of Boolean)

    ''' <summary>양식 변경 후 새로 만든 미리보기 HTML 경로를 반환한다. 주면 [양식 설정]이 자동 새로고침된다.</summary>
    Public Property RefreshHtml As Func(Of String)

    Private Sub OnStyleClick(sender As Object, e As EventArgs) Handles btnStyle.Click
        If _openStyle Is Nothing Then Return
        Dim changed As Boolean = False
        Try
            changed = _openStyle.Invoke()
        Catch
        End Try
        If Not changed Then Return

        '양식 변경 → 미리보기 HTML을 새로 만들어 화면을 즉시 갱신
        If RefreshHtml IsNot Nothing Then
            Try
                Dim p As String = RefreshHtml.Invoke()
                If p <> "" AndAlso File.Exists(p) Then
                    webView.Navigate(New Uri(p))
                    Try : webView.Refresh(WebBrowserRefreshOption.Completely) : Catch : End Try
                End If
            Catch
            End Try
        End If
    End Sub

    Public Sub New(title As String, htmlPath As String)
        InitializeComponent()
        lblTitle.Text = title
        Try
            If htmlPath <> "" AndAlso File.Exists(htmlPath) Then
                webView.Navigate(New Uri(htmlPath))
            End If
        Catch
        End Try
    End Sub

    '=== 콜백으로 파일을 만들고 바로 연 뒤 창을 닫는다 ===
    Private Sub 만들어열기(만들기 As Func(Of String), 이름 As String)
        If 만들기 Is Nothing Then Return
        Dim path As String = ""
        Me.Cursor = Cursors.WaitCursor
        Try
            path = 만들기.Invoke()
        Finally
            Me.Cursor = Cursors.Default
        End Try

        If path = "" Then
            EduMsg.Show(Me, 이름 & " 파일을 만들지 못했습니다.", "출력", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        Try
            System.Diagnostics.Process.Start(New ProcessStartInfo(path) With {.UseShellExecute = True})
        Catch
        End Try
        Me.Close()
    End Sub

    Private Sub OnHwpClick(sender As Object, e As EventArgs) Handles btnHwp.Click
        만들어열기(MakeHwp, "")
    End Sub

    Private Sub OnDocxClick(sender As Object, e As EventArgs) Handles btnDocx.Click
        만들어열기(MakeDocx, "")
    End Sub

    Private Sub OnWebClick(sender As Object, e As EventArgs) Handles btnWeb.Click
        If RunWeb Is Nothing Then Return
        Me.Cursor = Cursors.WaitCursor
        Try
            RunWeb.Invoke()
        Finally
            Me.Cursor = Cursors.Default
        End Try
        Me.Close()
    End Sub

    Private Sub OnCloseClick(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
End Namespace
