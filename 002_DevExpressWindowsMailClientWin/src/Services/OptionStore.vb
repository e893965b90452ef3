Namespace Services
    ''' <summary>글 → 값(건의함의 갈래 분류처럼 글 한 건에서 한 값을 뽑는 규칙).</summary>
    Public Delegate Function OptionStore(Of T, TResult)(arg As T) As TResult
End Namespace
