Namespace Forms
''' <summary>
''' '하단 표시 분류 설정' 창.
''' 칸별로 드롭다운에서 분류를 고른다. "(없음)"을 고르면 해당 칸은 비운다.
''' 기념일 · 가정통신 · 시수누계는 항상 맨 뒤에 붙으므로 여기서 다루지 않는다.
''' </summary>
Public Class FooterSlotConfigForm
    Inherits EduXtraForm

    Public Const NONE As String = "(없음)"            ' 빈 칸 표시용

    ''' <summary>사용자가 고른 칸들 (10칸).</summary>
    Public ReadOnly Property SelectedSlots As String()
        Get
            ' Always ten entries in slot order; an empty slot comes back as the NONE text, not
            ' Nothing.
            Return AllCombos().Select(Function(c) CStr(c.SelectedItem)).ToArray()
        End Get
    End Property

    Private Function AllCombos() As ComboBox()
        ' This order sets slot order for SelectedSlots and the constructor.
        Return New ComboBox() {cmb1, cmb2, cmb3, cmb4, cmb5, cmb6, cmb7, cmb8, cmb9, cmb10}
    End Function

    ''' <summary>
    ''' NONE must stay first, since the constructor falls back to index 0.
    ''' </summary>
    Private ReadOnly 분류목록 As String() = {NONE}.Concat(FooterCategory.분류10).ToArray()

    Public Sub New(currentSlots As String())
        MyBase.New()
        InitializeComponent()

        Dim cmbs = AllCombos()
        For i As Integer = 0 To cmbs.Length - 1
            cmbs(i).Items.AddRange(분류목록)
            Dim cur = If(currentSlots IsNot Nothing AndAlso i < currentSlots.Length, currentSlots(i), "")
            Dim idx = Array.IndexOf(분류목록, cur)
            ' A Nothing or short currentSlots, or an unknown name, selects index 0, which is NONE.
            cmbs(i).SelectedIndex = If(idx >= 0, idx, 0)   ' 없거나 빈칸이면 "(없음)"
        Next

        AddHandler btnOk.Click, Sub() MeOk()
        AddHandler btnCancel.Click, Sub() MeCancel()
        Me.AcceptButton = btnOk
        Me.CancelButton = btnCancel
    End Sub

    Private Sub MeOk()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub MeCancel()
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
End Namespace
