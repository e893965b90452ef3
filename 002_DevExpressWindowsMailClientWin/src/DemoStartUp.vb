' Shows and updates a fluent splash screen driven by a stream of status strings. The first OnNext
' opens the screen over AppProvider.MainForm. Each later OnNext writes the status into the right
' footer and sends the same options object to the open screen. OnCompleted closes it with a 300 ms
' closing delay. The options object built in the constructor is the shared state for every update.
Imports DevExpress.DevAV
Imports DevExpress.Utils
Imports DevExpress.WindowsMailClient.Win.Properties
Imports DevExpress.XtraSplashScreen
NotInheritable Class DemoStartUp
    Implements IObserver(Of String)

    Dim options As FluentSplashScreenOptions = Nothing

    Public Sub New()
        options = New FluentSplashScreenOptions() With {
            .Title = "",
            .Subtitle = "",
            .RightFooter = "",
            .LeftFooter = "",
            .LoadingIndicatorType = FluentLoadingIndicatorType.Gallery2,
    .OpacityColor = System.Drawing.Color.FromArgb(16, 110, 190),
     .Opacity = 130
}
        options.AppearanceLeftFooter.TextOptions.WordWrap = WordWrap.NoWrap
        options.LogoImageOptions.SvgImage = Resources.DevExpress_Logo_Mono
    End Sub

    Private Sub OnCompleted() Implements IObserver(Of String).OnCompleted
        SplashScreenManager.CloseForm(False, 300, AppProvider.MainForm)
    End Sub
    Private Sub OnNext(ByVal status As String) Implements IObserver(Of String).OnNext
        ' The status passed on the opening call is not shown; it only creates the screen, and
        ' statuses from later calls fill the footer.
        If SplashScreenManager.Default Is Nothing Then
            SplashScreenManager.ShowFluentSplashScreen(options, Nothing, AppProvider.MainForm, False, False, True, SplashFormStartPosition.Default, New Point())
        Else
            options.RightFooter = status
            SplashScreenManager.Default.SendCommand(FluentSplashScreenCommand.UpdateStatus, options)
        End If
    End Sub
    Private Sub OnError(ByVal [error] As Exception) Implements IObserver(Of String).OnError
        Throw [error]
    End Sub
End Class
