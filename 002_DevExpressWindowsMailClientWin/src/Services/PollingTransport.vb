Namespace Services

    ''' <summary>
    ''' 서버 푸시 없이 HTTP(ChatWebApi)만 쓰는 전송 계층. 새 글은 채팅창이 타이머로 직접 물어 온다
    ''' (IsPush=False 이면 짧은 간격). 그래서 이 계층은 이벤트를 올리지 않고, 알림(Notify*)은 보낼 곳이 없다.
    ''' </summary>
    Public Class PollingTransport
        Implements IChatTransport

        ''' <summary>
        ''' Holds the room ids passed to JoinRoom. Every access locks on the set itself.
        ''' </summary>
        Private ReadOnly joined As New HashSet(Of String)

        Public Event MessagesArrived(room As String, list As List(Of ChatMsg)) Implements IChatTransport.MessagesArrived
        Public Event MessageChanged(room As String, message As ChatMsg) Implements IChatTransport.MessageChanged
        Public Event PinChanged(room As String, num As Long, text As String, sender As String) Implements IChatTransport.PinChanged
        Public Event StateChanged(room As String) Implements IChatTransport.StateChanged
        Public Event Reconnected() Implements IChatTransport.Reconnected

        Public ReadOnly Property IsPush As Boolean Implements IChatTransport.IsPush
            Get
                ' Always False, so callers go by polling instead of waiting for the events.
                Return False
            End Get
        End Property

        ''' <summary>연결할 허브가 없으니 들어간 방 목록만 새로 시작한다.</summary>
        Public Sub StartUp() Implements IChatTransport.StartUp
            ' StartUp and Shutdown do the same thing here: they empty the room set.
            SyncLock joined
                joined.Clear()
            End SyncLock
        End Sub

        Public Sub Shutdown() Implements IChatTransport.Shutdown
            SyncLock joined
                joined.Clear()
            End SyncLock
        End Sub

        Public Sub JoinRoom(roomId As String) Implements IChatTransport.JoinRoom
            ' Null or empty ids are ignored. The HashSet makes joining the same room again do
            ' nothing.
            If String.IsNullOrEmpty(roomId) Then Return
            SyncLock joined
                joined.Add(roomId)
            End SyncLock
        End Sub

        Public Function LoadRecent(roomId As String) As List(Of ChatMsg) Implements IChatTransport.LoadRecent
            ' The first load fetches 50 messages, and each LoadBefore page fetches 100.
            Return ChatWebApi.LoadRecent(roomId, 50)
        End Function

        Public Function LoadSince(roomId As String, sinceNum As Long) As List(Of ChatMsg) Implements IChatTransport.LoadSince
            ' The polling timer calls this with the last number it holds to pick up newer
            ' messages.
            Return ChatWebApi.LoadSince(roomId, sinceNum)
        End Function

        Public Function LoadBefore(roomId As String, beforeNum As Long) As List(Of ChatMsg) Implements IChatTransport.LoadBefore
            Return ChatWebApi.LoadBefore(roomId, beforeNum, 100)
        End Function

        Public Function SendText(roomId As String, content As String, replyTo As Long, replySender As String, replyText As String, Optional dept As String = "") As Boolean Implements IChatTransport.SendText
            Dim num As Long = 0
            ' num is a local that is not given back; only the success flag reaches the caller. The
            ' last argument is passed as "".
            Return ChatWebApi.Send(roomId, content, replyTo, replySender, replyText, num, dept, "")
        End Function

        Public Function SendFile(roomId As String, filePath As String, Optional dept As String = "") As String Implements IChatTransport.SendFile
            Dim num As Long = 0
            ' ChatWebApi's string result is returned unchanged.
            Return ChatWebApi.SendFile(roomId, filePath, num, dept, "")
        End Function

        ' 폴링에서는 다른 창이 다음 폴링 때 바뀐 글을 받아 가므로 알릴 곳이 없다.
        Public Sub NotifyChanged(roomId As String, num As Long) Implements IChatTransport.NotifyChanged
            ' All three Notify methods only clear this process's cache for the room, so the next
            ' load goes to the server.
            ChatWebApi.InvalidateRoomCache(roomId)
        End Sub

        Public Sub NotifyState(roomId As String) Implements IChatTransport.NotifyState
            ChatWebApi.InvalidateRoomCache(roomId)
        End Sub

        Public Sub NotifyPin(roomId As String) Implements IChatTransport.NotifyPin
            ChatWebApi.InvalidateRoomCache(roomId)
        End Sub

        Public Function GetUnreadCounts(reads As Dictionary(Of String, Long)) As Dictionary(Of String, Integer) Implements IChatTransport.GetUnreadCounts
            ' The read map is passed straight through, and the counts come from ChatWebApi.
            Return ChatWebApi.GetUnreadCounts(reads)
        End Function
    End Class

End Namespace
