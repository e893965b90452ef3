' Stand-in for the DevExpress.LookAndFeel part of the DevExpress WinForms library: the chosen style is kept as a value.
Namespace DevExpress.LookAndFeel
    Public Enum LookAndFeelStyle
        Skin
        Flat
    End Enum

    Public Class UserLookAndFeel
        Public Property Style As LookAndFeelStyle = LookAndFeelStyle.Skin
        Public Property UseDefaultLookAndFeel As Boolean = True
    End Class
End Namespace
