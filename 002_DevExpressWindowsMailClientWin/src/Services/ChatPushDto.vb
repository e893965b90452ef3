' Carries one chat message as pushed by the hub. PushTransport copies every field one-to-one into
' a ChatMsg, for both new and changed messages. Strings default to empty.
Namespace Services

    ''' <summary>
    ''' SignalR 푸시로 받는 메시지 데이터.
    ''' </summary>
    Public Class ChatPushDto
        Public Property Num As Long
        Public Property SenderKey As String = ""
        Public Property Sender As String = ""
        Public Property Content As String = ""
        Public Property Time As String = ""
        Public Property FileId As Long
        Public Property FileName As String = ""
        Public Property ReplyTo As Long
        Public Property ReplySender As String = ""
        Public Property ReplyText As String = ""
    End Class

End Namespace
