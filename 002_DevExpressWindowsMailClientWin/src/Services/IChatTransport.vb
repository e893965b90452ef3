Namespace Services

    ''' <summary>
    ''' 채팅 전송 계층 — 서버 푸시(PushTransport) 또는 폴링(PollingTransport). ChatTransportFactory 가 고른다.
    ''' </summary>
    Public Interface IChatTransport
        ''' <summary>
        ''' Every event except Reconnected carries the room identifier as its first argument.
        ''' </summary>
        Event MessagesArrived(room As String, list As List(Of ChatMsg))
        Event MessageChanged(room As String, message As ChatMsg)
        Event PinChanged(room As String, num As Long, text As String, sender As String)
        Event StateChanged(room As String)
        Event Reconnected()
        ''' <summary>
        ''' This lets callers tell which transport kind they hold without checking the concrete
        ''' type.
        ''' </summary>
        ReadOnly Property IsPush As Boolean
        ''' <summary>
        ''' The interface imposes no call order. Any need to call StartUp before JoinRoom or the
        ''' Load methods rests with each implementation.
        ''' </summary>
        Sub StartUp()
        Sub Shutdown()
        Sub JoinRoom(roomId As String)
        Function LoadRecent(roomId As String) As List(Of ChatMsg)
        Function LoadSince(roomId As String, sinceNum As Long) As List(Of ChatMsg)
        Function LoadBefore(roomId As String, beforeNum As Long) As List(Of ChatMsg)
        ''' <summary>
        ''' dept defaults to "" in both send methods. SendText returns a Boolean, whereas SendFile
        ''' returns a String.
        ''' </summary>
        Function SendText(roomId As String, content As String, replyTo As Long, replySender As String, replyText As String, Optional dept As String = "") As Boolean
        Function SendFile(roomId As String, filePath As String, Optional dept As String = "") As String
        Sub NotifyChanged(roomId As String, num As Long)
        Sub NotifyState(roomId As String)
        Sub NotifyPin(roomId As String)
        ''' <summary>
        ''' This maps String keys with Long values in to String keys with Integer counts out.
        ''' </summary>
        Function GetUnreadCounts(reads As Dictionary(Of String, Long)) As Dictionary(Of String, Integer)
    End Interface

End Namespace
