' Declares a designer-generated Windows Forms form class holding two public numeric fields, four
' private Boolean flags and the designer's component container.
Imports System.ComponentModel
Imports DevExpress.Skins
Imports DevExpress.LookAndFeel
Imports System.Net.Http
Imports System.Text.Json

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class form_user
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Visual Basic starts these numeric fields at zero and the Boolean flags below at False.
    ''' </summary>
    Public ExtFlag As Integer
    Public TRIES As Long
    Dim 비밀번호일치 As Boolean
    Dim dgvLoading As Boolean
    Dim _반콤보서버경고 As Boolean
    Dim _정본띄움 As Boolean

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

End Class
