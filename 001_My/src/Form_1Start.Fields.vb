' Declares the startup form's state fields, each starting false, empty or zero (one public, the
' rest private), along with its constructor and a Dispose override that releases the components
' container.
Partial Public Class Form_1Start
    Inherits System.Windows.Forms.Form

    'Windows 폼 디자이너에 필요합니다.

    Private WindowFormState As Boolean = False
    Private 이지에듀비밀번호 As String = ""
    Private 검인정 As String = ""
    Private 비번저장여부 As Boolean = False
    Private 레지비밀번호 As String = ""
    Public 폼로드완료 As Boolean = False
    Private 엣지스타트여부 As Boolean = False
    Private 엣지설치여부 As Boolean = False
    Private 엣지브라우저설치여부 As Boolean = False
    Private 엣지접속사이트 As String = ""
    Private 내예문공유여부 As Boolean = False
    Private CCOL As Integer = 0
    Private RROW As Integer = 0
    Private CCOL2 As Integer = 0
    Private RROW2 As Integer = 0

    ''' <summary>
    ''' The constructor only builds the form's controls by calling InitializeComponent.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on an explicit Dispose call (not during finalization)
            ' and only when a container exists.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base form is always disposed, even if releasing the
            ' components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
