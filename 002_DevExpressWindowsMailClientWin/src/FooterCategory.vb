Public Module FooterCategory

    ''' <summary>[1행]에서 종전대로 쓰는 분류들입니다.</summary>
    Public ReadOnly 분류10() As String = New String() {
        "지혜의 글", "생활영어", "사자성어", "한자", "속담",
        "수수께끼", "명언", "상식", "우리말", "안전·인성"
    }

    ' 2행에서 묶이는 분류 묶음
    ' 키 = 2행에 보이는 이름(새 이름), 값 = 그 안에 포함된 분류들
    Private ReadOnly _묶음 As New System.Collections.Generic.Dictionary(Of String, String()) From {
        {"생활영어", New String() {"생활영어", "세계인사말"}},
        {"사자성어", New String() {"사자성어", "사자성어퀴즈"}},
        {"한자", New String() {"한자", "한자 8급", "한자 7급"}},
        {"속담", New String() {"속담"}},
        {"수수께끼", New String() {"수수께끼"}},
        {"지혜의 글", New String() {"지혜의글"}},
        {"명언", New String() {"명언"}},
        {"상식", New String() {"상식"}},
        {"우리말", New String() {"순우리말", "바른말고운말"}},
        {"안전·인성", New String() {"안전인성", "오늘의미션"}},
        {"기념일", New String() {"기념일"}}
    }

    ''' <summary>옛 분류명을 받아 그것이 속한 '카테고리' 이름들(묶음)을 돌려줍니다. 모르면 자기 자신을 돌려줍니다.</summary>
    Public Function 속한카테고리(분류 As String) As String()
        Dim key = (If(분류, "")).Trim()
        If key = "" Then Return New String() {}
        ' This returns the stored array itself, not a copy, so changing its elements changes the
        ' group.
        If _묶음.ContainsKey(key) Then Return _묶음(key)
        ' A member name such as "세계인사말" returns only itself, just as an unknown name does.
        For Each kv In _묶음
            If kv.Value.Contains(key) Then Return New String() {key}
        Next
        Return New String() {key}
    End Function

    ''' <summary>옛 분류명을 받아 저장될 '새 이름(대표)'을 돌려줍니다. 모르면 그대로 둡니다.</summary>
    Public Function 새이름(옛분류 As String) As String
        Dim key = (If(옛분류, "")).Trim()
        If key = "" Then Return key
        ' Group names are checked first, so "생활영어", which is both a key and a member, stays as is.
        If _묶음.ContainsKey(key) Then Return key
        For Each kv In _묶음
            ' For example, "한자 8급" gives "한자" and "지혜의글" gives "지혜의 글".
            If kv.Value.Contains(key) Then Return kv.Key
        Next
        Return key
    End Function

End Module
