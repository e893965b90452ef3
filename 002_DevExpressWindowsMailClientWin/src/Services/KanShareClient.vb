Namespace Services

''' <summary>반영 결과.</summary>
Public Class KanShareUpResult
    ''' <summary>
    ''' Defaults to a failure result with Ok and Skipped both False; callers set whichever applies.
    ''' </summary>
    Public Property Ok As Boolean = False
    Public Property Skipped As Boolean = False   '내 게시물 최신(덮어쓸 게 없음)
    Public Property Msg As String = ""
End Class


''' <summary>칸 공유 자료실 항목.</summary>
Public Class KanShareItem
    Public Id As Integer
    Public Sido As String = "", School As String = "", Year As String = ""
    Public Hak As Integer, Ban As Integer
    Public Size As Long, Raw As Long
    Public Ver As String = "", Updated As String = ""
End Class

End Namespace
