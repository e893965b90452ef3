''' <summary>
''' Both buttons close a modal showing with DialogResult.Cancel.
''' </summary>
Friend Class Form_View1

    ''' <summary>
    ''' Controls exist only after InitializeComponent returns.
    ''' </summary>
    Public Sub New()

        ' 이 부분은 디자이너에서 필요합니다.
        InitializeComponent()

    End Sub


End Class
