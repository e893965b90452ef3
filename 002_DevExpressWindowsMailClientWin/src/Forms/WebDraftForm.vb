Imports System.IO
Imports System.Text.RegularExpressions

Namespace Forms
''' <summary>
''' 홈페이지 「학사일정 미리 짜보기」 쪽을 이 컴퓨터에서 여는 창 (EASYEDU_WEBDRAFT 에 그 HTML 경로).
''' 쪽이 여섯 자리 번호를 알려 오면(postMessage) 열려 있는 학사일정 창이 그 번호의 일정을 가져온다.
''' </summary>
Public Class WebDraftForm
    Inherits Form

    Private ReadOnly _경로 As String
    Private ReadOnly webView As New Microsoft.Web.WebView2.WinForms.WebView2 With {.Dock = DockStyle.Fill}

    Public Sub New(htmlPath As String)
        ' A null path becomes "", which File.Exists rejects on load, so the title shows the
        ' missing-file note.
        _경로 = If(htmlPath, "")
        Text = "홈페이지에서 학사일정 짜기"
        Controls.Add(webView)
        AddHandler Load, AddressOf 쪽열기
    End Sub

    Private Async Sub 쪽열기(sender As Object, e As EventArgs)
        If Not File.Exists(_경로) Then
            Text &= " — 파일이 없습니다: " & _경로
            Return
        End If
        Try
            ' CoreWebView2 exists only after this await, and the handler is attached before
            ' Navigate so no message from the first load is missed.
            Await webView.EnsureCoreWebView2Async(Nothing)
            AddHandler webView.CoreWebView2.WebMessageReceived, AddressOf 번호받음
            webView.CoreWebView2.Navigate(New Uri(Path.GetFullPath(_경로)).AbsoluteUri)
        Catch
            ' Any setup failure falls back to opening the file through Process.Start, and errors
            ' there are ignored.
            Try : Process.Start(_경로) : Catch : End Try
        End Try
    End Sub

    Private Sub 번호받음(sender As Object, e As Microsoft.Web.WebView2.Core.CoreWebView2WebMessageReceivedEventArgs)
        Dim 글 = ""
        ' A non-string message makes TryGetWebMessageAsString throw, so the raw JSON text is
        ' searched instead.
        Try : 글 = e.TryGetWebMessageAsString() : Catch : 글 = e.WebMessageAsJson : End Try
        ' Takes the first standalone run of exactly six letters or digits: "id=ab12CD" gives
        ' "ab12CD", and a seven-character run does not match.
        Dim m = Regex.Match(If(글, ""), "\b[0-9A-Za-z]{6}\b")
        If Not m.Success Then Return
        ' Only the first open, undisposed HaksaForm loads the draft; with none open the number is
        ' dropped.
        For Each f As Form In Application.OpenForms
            Dim 학사창 = TryCast(f, HaksaForm)
            If 학사창 Is Nothing OrElse 학사창.IsDisposed Then Continue For
            Dim 일 As New HaksaForm.ShownActionState With {._draftId = m.Value, ._ownerForm = 학사창}
            일.LoadWebDraft()
            Exit For
        Next
    End Sub

End Class
End Namespace
