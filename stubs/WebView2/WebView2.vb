' Stand-in for the WebView2 browser control (Microsoft.Web.WebView2.WinForms / .Core), whose browser engine can't
' run here. A plain control: it loads the page it is sent to (a local file, over HTTP, or a string), keeps the
' address and the history, raises the navigation events the code awaits and shows the page's title and text
' plainly. It runs no script: ExecuteScriptAsync answers only location.hash/href/search/pathname.
Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports Microsoft.Web.WebView2.Core

Namespace Microsoft.Web.WebView2.WinForms

    Public Class CoreWebView2CreationProperties
    End Class

    Public Class WebView2
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _view As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical,
                                                   .Dock = DockStyle.Fill, .BorderStyle = BorderStyle.None, .BackColor = Color.White}
        Private _core As CoreWebView2
        Private _zoom As Double = 1.0

        Public Sub New()
            Controls.Add(_view)
        End Sub

        Public Property CreationProperties As CoreWebView2CreationProperties
        Public Property AllowExternalDrop As Boolean = True

        Public Property DefaultBackgroundColor As Color
            Get
                Return _view.BackColor
            End Get
            Set(value As Color)
                _view.BackColor = value
            End Set
        End Property

        Public Property ZoomFactor As Double
            Get
                Return _zoom
            End Get
            Set(value As Double)
                _zoom = value
                ' The real control zooms the rendered page by ZoomFactor; this stub only scales
                ' the font of its text box.
                _view.Font = New Font(Font.FontFamily, CSng(Font.Size * value))
            End Set
        End Property

        ' Nothing until EnsureCoreWebView2Async (or setting Source) has started the view.
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public ReadOnly Property CoreWebView2 As CoreWebView2
            Get
                Return _core
            End Get
        End Property

        Public Property Source As Uri
            Get
                Return If(_core Is Nothing, Nothing, New Uri(_core.Source))
            End Get
            Set(value As Uri)
                If _core Is Nothing Then _core = New CoreWebView2(AddressOf ShowPage)
                _core.Navigate(value.AbsoluteUri)
            End Set
        End Property

        Public Function EnsureCoreWebView2Async(Optional environment As CoreWebView2Environment = Nothing) As Task
            ' The environment argument is ignored and the task completes at once, where the real
            ' control starts a browser process with that environment.
            If _core Is Nothing Then _core = New CoreWebView2(AddressOf ShowPage)
            Return Task.CompletedTask
        End Function

        Public Function ExecuteScriptAsync(script As String) As Task(Of String)
            ' Before EnsureCoreWebView2Async or Source has run, _core is Nothing, so this throws
            ' NullReferenceException, where the real control throws InvalidOperationException.
            Return Task.FromResult(_core.Evaluate(script))
        End Function

        Private Sub ShowPage(text As String)
            If InvokeRequired Then
                BeginInvoke(New Action(Of String)(AddressOf ShowPage), text)
            Else
                _view.Text = text
            End If
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            SuspendLayout()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ResumeLayout()
        End Sub
    End Class

End Namespace

Namespace Microsoft.Web.WebView2.Core

    Public Enum CoreWebView2WebErrorStatus
        Unknown
        HostNameNotResolved
        CannotConnect
    End Enum

    Public Class CoreWebView2Environment
        Public Shared Function CreateAsync(Optional browserExecutableFolder As String = Nothing, Optional userDataFolder As String = Nothing,
                                           Optional options As Object = Nothing) As Task(Of CoreWebView2Environment)
            ' browserExecutableFolder and options are ignored here; the only effect is that the
            ' user data folder is created.
            If userDataFolder <> "" Then Directory.CreateDirectory(userDataFolder)
            Return Task.FromResult(New CoreWebView2Environment())
        End Function
    End Class

    Public Class CoreWebView2Settings
        Public Property AreDefaultContextMenusEnabled As Boolean = True
        Public Property IsStatusBarEnabled As Boolean = True
    End Class

    Public Class CoreWebView2SourceChangedEventArgs
        Inherits EventArgs
    End Class

    Public Class CoreWebView2NavigationCompletedEventArgs
        Inherits EventArgs
        Public ReadOnly Property IsSuccess As Boolean
        Public ReadOnly Property WebErrorStatus As CoreWebView2WebErrorStatus

        Friend Sub New(status As CoreWebView2WebErrorStatus)
            IsSuccess = status = CoreWebView2WebErrorStatus.Unknown
            WebErrorStatus = status
        End Sub
    End Class

    Public Class CoreWebView2WebMessageReceivedEventArgs
        Inherits EventArgs
        Public ReadOnly Property WebMessageAsJson As String

        Friend Sub New(json As String)
            WebMessageAsJson = json
        End Sub

        ' The message as text when the page posted a string, else Nothing.
        Public Function TryGetWebMessageAsString() As String
            ' The real TryGetWebMessageAsString throws ArgumentException when the message is not a
            ' string; this stub returns Nothing.
            If Not WebMessageAsJson.StartsWith("""") Then Return Nothing
            Return Regex.Unescape(WebMessageAsJson.Substring(1, WebMessageAsJson.Length - 2))
        End Function
    End Class

    Public Class CoreWebView2NewWindowRequestedEventArgs
        Inherits EventArgs
        Public Property Handled As Boolean
        Public ReadOnly Property Uri As String

        Friend Sub New(address As String)
            Uri = address
        End Sub
    End Class

    Public Class CoreWebView2
        Private ReadOnly _show As Action(Of String)
        Private ReadOnly _history As New List(Of String)
        Private ReadOnly _scripts As New List(Of String)
        Private _pos As Integer = -1
        Private _navigation As Integer
        Private _page As String = ""

        Public Event SourceChanged As EventHandler(Of CoreWebView2SourceChangedEventArgs)
        Public Event NavigationCompleted As EventHandler(Of CoreWebView2NavigationCompletedEventArgs)
        ''' <summary>
        ''' WebMessageReceived and NewWindowRequested are never raised by this stub, while the real
        ''' control raises them when a page posts a message or asks for a new window.
        ''' </summary>
        Public Event WebMessageReceived As EventHandler(Of CoreWebView2WebMessageReceivedEventArgs)
        Public Event NewWindowRequested As EventHandler(Of CoreWebView2NewWindowRequestedEventArgs)

        Friend Sub New(show As Action(Of String))
            _show = show
        End Sub

        Public ReadOnly Property Settings As New CoreWebView2Settings

        Public ReadOnly Property Source As String
            Get
                Return If(_pos < 0, "about:blank", _history(_pos))
            End Get
        End Property

        Public ReadOnly Property CanGoBack As Boolean
            Get
                Return _pos > 0
            End Get
        End Property

        Public ReadOnly Property CanGoForward As Boolean
            Get
                Return _pos < _history.Count - 1
            End Get
        End Property

        Public Sub Navigate(uri As String)
            Visit(uri)
            Load(Nothing)
        End Sub

        Public Sub NavigateToString(htmlContent As String)
            Visit("about:blank")
            Load(htmlContent)
        End Sub

        Public Sub GoBack()
            _pos -= 1
            Load(Nothing)
        End Sub

        Public Sub GoForward()
            _pos += 1
            Load(Nothing)
        End Sub

        ' A load still under way is dropped.
        Public Sub [Stop]()
            _navigation += 1
        End Sub

        ' Kept for the documents to come; no script runs here. The answer is the script's id.
        Public Function AddScriptToExecuteOnDocumentCreatedAsync(javaScript As String) As Task(Of String)
            _scripts.Add(javaScript)
            Return Task.FromResult(CStr(_scripts.Count))
        End Function

        ' With no script in the page to take it, the message is shown under the page's text.
        Public Sub PostWebMessageAsJson(webMessageAsJson As String)
            _show(_page & vbCrLf & vbCrLf & webMessageAsJson)
        End Sub

        Private Sub Visit(address As String)
            _history.RemoveRange(_pos + 1, _history.Count - _pos - 1)
            _history.Add(address)
            _pos += 1
        End Sub

        Private Async Sub Load(html As String)
            _navigation += 1
            Dim navigation = _navigation
            Dim address = Source
            Await Task.Yield()
            ' Only SourceChanged and NavigationCompleted are raised; the real control also raises
            ' NavigationStarting, ContentLoading and DOMContentLoaded, which this stub does not
            ' declare.
            RaiseEvent SourceChanged(Me, New CoreWebView2SourceChangedEventArgs())
            Dim status = CoreWebView2WebErrorStatus.Unknown
            Try
                If html Is Nothing Then html = Await Task.Run(Function() Fetch(address))
            Catch ex As Exception
                html = address & vbCrLf & ex.Message
                status = If(TypeOf ex Is WebException AndAlso CType(ex, WebException).Status = WebExceptionStatus.NameResolutionFailure,
                            CoreWebView2WebErrorStatus.HostNameNotResolved, CoreWebView2WebErrorStatus.CannotConnect)
            End Try
            If navigation <> _navigation Then Return
            _page = PlainText(html)
            _show(_page)
            RaiseEvent NavigationCompleted(Me, New CoreWebView2NavigationCompletedEventArgs(status))
        End Sub

        Private Shared Function Fetch(address As String) As String
            Dim u As New Uri(address)
            If u.IsFile Then Return File.ReadAllText(u.LocalPath)
            Using client As New WebClient With {.Encoding = Text.Encoding.UTF8}
                Return client.DownloadString(u)
            End Using
        End Function

        ' The page's title, then its text without tags, scripts and styles.
        Private Shared Function PlainText(html As String) As String
            Dim title = Regex.Match(html, "<title[^>]*>(.*?)</title>", RegexOptions.IgnoreCase Or RegexOptions.Singleline).Groups(1).Value
            Dim body = Regex.Replace(html, "<(script|style|title|head)[^>]*>.*?</\1>", "", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            body = Regex.Replace(body, "<(br|/p|/div|/tr|/li|/h\d)[^>]*>", vbCrLf, RegexOptions.IgnoreCase)
            body = Regex.Replace(body, "<(/td|/th)[^>]*>", vbTab, RegexOptions.IgnoreCase)
            body = WebUtility.HtmlDecode(Regex.Replace(body, "<[^>]*>", ""))
            Dim lines = body.Split({vbCrLf, vbLf}, StringSplitOptions.None).Select(Function(l) l.Trim()).Where(Function(l) l <> "")
            Return If(title.Trim() = "", "", WebUtility.HtmlDecode(title.Trim()) & vbCrLf & vbCrLf) & String.Join(vbCrLf, lines)
        End Function

        ' Only the page's address can be read: location.hash, .href, .search or .pathname, also inside
        ' decodeURIComponent(...). The answer is JSON, as a script's result is; anything else answers null.
        Friend Function Evaluate(script As String) As String
            Dim m = Regex.Match(script.Trim(), "^(decodeURIComponent\()?location\.(hash|href|search|pathname)\)?;?$")
            If Not m.Success Then Return "null"
            Dim u As New Uri(Source)
            Dim value As String
            Select Case m.Groups(2).Value
                Case "hash" : value = u.Fragment
                Case "search" : value = u.Query
                Case "pathname" : value = u.AbsolutePath
                Case Else : value = u.AbsoluteUri
            End Select
            If m.Groups(1).Success Then value = Uri.UnescapeDataString(value)
            Return """" & value.Replace("\", "\\").Replace("""", "\""") & """"
        End Function
    End Class

End Namespace
