<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form_viewGong
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form은 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Panel_OutLine As System.Windows.Forms.Panel
    Friend WithEvents Label_Title As System.Windows.Forms.Label
    Friend WithEvents PictureBox_Title As System.Windows.Forms.PictureBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Button_03 As System.Windows.Forms.Button
    Friend WithEvents Button_02 As System.Windows.Forms.Button
    Friend WithEvents Button_01 As System.Windows.Forms.Button
    Friend WithEvents Open_01 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Rich2 As System.Windows.Forms.RichTextBox
    Friend WithEvents Rich1 As System.Windows.Forms.RichTextBox
    Friend WithEvents Fp1 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents Fp1_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents Picture_01 As PictureBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Button16 As Button
    Friend WithEvents Label6 As Label
    Friend WithEvents Panel3 As Panel
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Panel4 As Panel
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents Button1 As Button
    Friend WithEvents allSchool As LinkLabel
    Friend WithEvents mySchool As LinkLabel
    Friend WithEvents Label7 As Label
    Public 조회디비아이디 As String
    Public 조회학년 As String
    Public 조회학기 As String
    Public 조회과목 As String
    Public 조회소단원 As String
    Public 조회학습주제 As String
    Public 조회쪽수 As String
    Public 조회차시 As String
    Public 조회수업안내 As String
    Public 조회수업안내로우 As Integer
    Public 조회참고준비물 As String
    Public 조회준비물 As String
    Public 조회시도명 As String
    Public 조회학교명 As String
    Public 조회올린시간 As String
    Public 조회올린사람 As String
    Public 조회적용횟수 As Integer = 0
    Public 사용자선택로우 As Integer = 0
    Public 사용자선택아이디 As Integer = 0

End Class
