' Stand-in for AxFPSpreadADO.AxfpSpread (the ActiveX spreadsheet's WinForms host), which can't be had here:
' the forms only place it, so it is a plain control that takes the designer's setup.
Imports System.ComponentModel

Namespace AxFPSpreadADO

    Public Class AxfpSpread
        Inherits Control
        Implements ISupportInitialize

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            SuspendLayout()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ResumeLayout()
        End Sub

    End Class

End Namespace
