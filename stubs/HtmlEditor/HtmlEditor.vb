' Stand-in for MSDN.Html.Editor.HtmlEditorControl (an HTML editing control), which can't be had here:
' a plain multi-line text box whose InnerText is the text it holds.
Namespace MSDN.Html.Editor

    Public Class HtmlEditorControl
        Inherits TextBox

        Public Sub New()
            Multiline = True
            ScrollBars = ScrollBars.Vertical
        End Sub

        Public Property InnerText As String
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property

    End Class

End Namespace
