' Stand-in for the splash screens and wait forms of the DevExpress WinForms library (DevExpress.XtraSplashScreen):
' a plain top-most form with a caption and a description (wait form) or title, subtitle and footers (fluent splash).
' Written from the program's calls.
Imports DevExpress.Utils

Namespace DevExpress.XtraSplashScreen

    ''' <summary>
    ''' Imitates the library's wait forms and fluent splash screens with one borderless top-most
    ''' form holding a caption, a description and two footers. The form is built and shown on the
    ''' calling thread, not on a separate splash thread as in the library. Default points at the
    ''' manager whose form is open, and showing a new form closes the old one.
    ''' </summary>
    Public Enum SplashFormStartPosition
        [Default]
    End Enum
    Public Enum FluentLoadingIndicatorType
        Gallery2
    End Enum
    Public Enum FluentSplashScreenCommand
        UpdateStatus
    End Enum

    Public Class FluentSplashScreenOptions
        Public Property Title As String = ""
        Public Property Subtitle As String = ""
        Public Property LeftFooter As String = ""
        Public Property RightFooter As String = ""
        ''' <summary>
        ''' LoadingIndicatorType, Opacity and LogoImageOptions are kept but never drawn in this
        ''' stub, so no loading indicator or logo appears.
        ''' </summary>
        Public Property LoadingIndicatorType As FluentLoadingIndicatorType
        Public Property OpacityColor As Color = Color.FromArgb(16, 110, 190)
        Public Property Opacity As Integer = 255
        Public ReadOnly Property AppearanceLeftFooter As New AppearanceObject()
        Public ReadOnly Property LogoImageOptions As New ImageOptions()
    End Class

    ' Shows one splash or wait form at a time; Default is the manager of the form on screen, or Nothing.
    Public Class SplashScreenManager
        Private Shared _default As SplashScreenManager
        Private ReadOnly _form As Form
        Private ReadOnly _caption, _description, _leftFooter, _rightFooter As Label

        Public Shared ReadOnly Property [Default] As SplashScreenManager
            Get
                Return _default
            End Get
        End Property

        Private Sub New(width As Integer, height As Integer, back As Color, fore As Color)
            _form = New Form With {.FormBorderStyle = FormBorderStyle.None, .StartPosition = FormStartPosition.CenterScreen, .ShowInTaskbar = False,
                                   .TopMost = True, .Size = New Size(width, height), .BackColor = back, .ForeColor = fore}
            _caption = New Label With {.Dock = DockStyle.Top, .Height = height \ 2, .TextAlign = ContentAlignment.BottomCenter}
            _caption.Font = New Font(_form.Font.FontFamily, 12, FontStyle.Bold)
            _description = New Label With {.Dock = DockStyle.Top, .Height = height \ 4, .TextAlign = ContentAlignment.TopCenter}
            _leftFooter = New Label With {.Dock = DockStyle.Left, .Width = width \ 2, .TextAlign = ContentAlignment.BottomLeft}
            _rightFooter = New Label With {.Dock = DockStyle.Right, .Width = width \ 2, .TextAlign = ContentAlignment.BottomRight}
            Dim foot As New Panel With {.Dock = DockStyle.Bottom, .Height = 28, .Padding = New Padding(10, 0, 10, 6)}
            foot.Controls.AddRange({_leftFooter, _rightFooter})
            _form.Controls.AddRange({foot, _description, _caption})
        End Sub

        Private Sub Open(owner As Form)
            _default = Me
            If owner IsNot Nothing AndAlso Not owner.IsDisposed AndAlso owner.Visible Then
                _form.StartPosition = FormStartPosition.CenterParent
                _form.Show(owner)
                _form.Location = New Point(owner.Left + (owner.Width - _form.Width) \ 2, owner.Top + (owner.Height - _form.Height) \ 2)
            Else
                _form.Show()
            End If
            _form.Refresh()
        End Sub

        Private Sub Close()
            If _default Is Me Then _default = Nothing
            If _form.IsDisposed Then Return
            If _form.InvokeRequired Then
                _form.BeginInvoke(New MethodInvoker(AddressOf _form.Close))
            Else
                _form.Close()
            End If
        End Sub

        Private Sub OnForm(a As Action)
            If _form.IsDisposed Then Return
            If _form.InvokeRequired Then _form.BeginInvoke(a) Else a() : _form.Refresh()
        End Sub

        Public Shared Sub ShowDefaultWaitForm(Optional caption As String = "Please Wait", Optional description As String = "Loading ...")
            If _default IsNot Nothing Then _default.Close()
            Dim m As New SplashScreenManager(280, 110, SystemColors.Window, SystemColors.WindowText)
            m._caption.Text = caption
            m._description.Text = description
            m.Open(Form.ActiveForm)
        End Sub

        Public Shared Sub CloseDefaultWaitForm()
            If _default IsNot Nothing Then _default.Close()
        End Sub

        Public Shared Sub ShowFluentSplashScreen(options As FluentSplashScreenOptions, Optional parentForm As Form = Nothing, Optional owner As Form = Nothing,
                                                 Optional useFadeIn As Boolean = False, Optional useFadeOut As Boolean = False, Optional throwIfShown As Boolean = True,
                                                 Optional startPos As SplashFormStartPosition = SplashFormStartPosition.Default, Optional location As Point = Nothing)
            ' Unlike the library, which throws when a splash form is already shown and
            ' throwIfShown is True, this stub closes the old form; useFadeIn, useFadeOut, startPos
            ' and location are ignored.
            If _default IsNot Nothing Then _default.Close()
            Dim m As New SplashScreenManager(560, 320, options.OpacityColor, Color.White)
            m.Apply(options)
            m.Open(If(parentForm, owner))
        End Sub

        Private Sub Apply(options As FluentSplashScreenOptions)
            _caption.Text = options.Title
            _description.Text = options.Subtitle
            _leftFooter.Text = options.LeftFooter
            _rightFooter.Text = options.RightFooter
            options.AppearanceLeftFooter.ApplyTo(_leftFooter)
            _leftFooter.AutoEllipsis = options.AppearanceLeftFooter.TextOptions.WordWrap = WordWrap.NoWrap
        End Sub

        ' Closes the splash form, after the given delay in milliseconds.
        Public Shared Sub CloseForm(Optional throwIfNotShown As Boolean = True, Optional delay As Integer = 0, Optional parentForm As Form = Nothing)
            ' throwIfNotShown is ignored: with no form shown this just returns, where the library
            ' throws when it is True.
            Dim m = _default
            If m Is Nothing Then Return
            If delay <= 0 Then m.Close() : Return
            _default = Nothing
            Dim t As New Timer With {.Interval = delay}
            AddHandler t.Tick, Sub()
                                   t.Stop() : t.Dispose()
                                   m.Close()
                               End Sub
            t.Start()
        End Sub

        Public Sub SetWaitFormDescription(description As String)
            OnForm(Sub() _description.Text = description)
        End Sub

        Public Sub SendCommand(cmd As [Enum], arg As Object)
            If cmd.Equals(FluentSplashScreenCommand.UpdateStatus) Then
                Dim o = TryCast(arg, FluentSplashScreenOptions)
                If o IsNot Nothing Then OnForm(Sub() Apply(o)) Else OnForm(Sub() _rightFooter.Text = Convert.ToString(arg))
            End If
        End Sub
    End Class
End Namespace
