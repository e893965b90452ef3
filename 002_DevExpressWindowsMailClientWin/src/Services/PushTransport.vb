' Connects to a SignalR hub and turns its ReceiveMessage, MessageChanged, PinChanged and
' StateChanged pushes into IChatTransport events, while history, sending and unread counts go
' through ChatWebApi over HTTP. StartUp must run first: it builds the hub, wires the handlers,
' waits up to four seconds for the connection, then registers the user's sender keys. The
' connected flag gates every hub call and backs IsPush. It is set on a successful start or
' reconnect, and cleared when the current hub reports Reconnecting or Closed. Hub failures are
' swallowed, so callers only see IsPush turn False.
Imports Microsoft.AspNetCore.SignalR.Client
Imports Microsoft.AspNetCore.Http.Connections.Client

Namespace Services

    ''' <summary>
    ''' SignalR 푸시 (하이브리드). 서버 신규/수정/고정/상태를 즉시 받는다.
    ''' 연결 실패 시 connected=False.
    ''' 발송/읽음 등은 기존 ChatWebApi(HTTP) 그대로.
    ''' </summary>
    Public Class PushTransport
        Implements IChatTransport

        Private ReadOnly url As String
        ''' <summary>
        ''' Replaced on each StartUp call; the disconnect handler compares against this field to
        ''' ignore events from an older connection.
        ''' </summary>
        Private hub As HubConnection
        ''' <summary>
        ''' Written both by StartUp and by the hub's reconnect and disconnect callbacks.
        ''' </summary>
        Private connected As Boolean = False

        Public Sub New(serverUrl As String)
            url = serverUrl
        End Sub

        ''' <summary>
        ''' The reconnected link gets a new connection id, so the Register call is repeated before
        ''' Reconnected is raised. Errors are swallowed, so the returned task always completes.
        ''' </summary>
        Private Function OnHubReconnected(connectionId As String) As Task
            Try
                connected = True
                DoRegister()           ' 재연결마다 다시 등록
                RaiseEvent Reconnected()
            Catch
            End Try
            Return Task.CompletedTask
        End Function

        ''' <summary>
        ''' Reconnecting and Closed both mean the hub is unusable until a reconnect succeeds.
        ''' </summary>
        Private Function OnHubDisconnected(ex As Exception) As Task
            ' Clearing the flag makes JoinRoom, the Notify methods and the post-send broadcasts
            ' skip the hub, while the HTTP calls keep working.
            connected = False
            Return Task.CompletedTask
        End Function

        ''' <summary>
        ''' Does nothing unless connected. The Register invocation is not waited on, so StartUp and
        ''' reconnect handling return without a round trip.
        ''' </summary>
        Private Sub DoRegister()
            Try
                If connected AndAlso hub IsNot Nothing Then
                    hub.InvokeAsync("Register", ChatWebApi.MySenderKeys())
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Raised from inside hub handlers, so they run on the thread the SignalR client delivers
        ''' on, not the thread that called StartUp.
        ''' </summary>
        Public Event MessagesArrived(room As String, list As List(Of ChatMsg)) Implements IChatTransport.MessagesArrived
        Public Event MessageChanged(room As String, message As ChatMsg) Implements IChatTransport.MessageChanged
        Public Event PinChanged(room As String, num As Long, text As String, sender As String) Implements IChatTransport.PinChanged
        Public Event StateChanged(room As String) Implements IChatTransport.StateChanged
        Public Event Reconnected() Implements IChatTransport.Reconnected

        Public ReadOnly Property IsPush As Boolean Implements IChatTransport.IsPush
            Get
                Return connected
            End Get
        End Property

        Public Sub StartUp() Implements IChatTransport.StartUp
            Try
                ' WithAutomaticReconnect makes the client retry by itself after a drop, raising
                ' Reconnecting and then either Reconnected or Closed.
                hub = New HubConnectionBuilder() _
                    .WithUrl(url, Sub(opt As HttpConnectionOptions) opt.AccessTokenProvider = Function() Task.FromResult("YOUR_CHAT_ACCESS_TOKEN")) _
                    .WithAutomaticReconnect() _
                    .Build()
                AddHandler hub.Reconnected, AddressOf OnHubReconnected
                ' A hub replaced by a later StartUp (sleep → wake) may report Closed late; only the current hub clears the flag.
                Dim h = hub
                ' Example: after a wake, StartUp builds hub B while hub A's Closed arrives late.
                ' Here h is A and hub is B, so the event is ignored and B's connected state stays
                ' as it is.
                Dim lost As Func(Of Exception, Task) = Function(ex) If(h Is hub, OnHubDisconnected(ex), Task.CompletedTask)
                AddHandler hub.Reconnecting, lost
                AddHandler hub.Closed, lost

                ' Each push carries a single message, wrapped in a one-item list to fit the batch
                ' shape of MessagesArrived.
                hub.On(Of String, ChatPushDto)("ReceiveMessage", Sub(room, dto)
                                                                     Dim m = New ChatMsg With {.Num = dto.Num, .SenderKey = dto.SenderKey, .Sender = dto.Sender,
                                                                                               .Content = dto.Content, .Time = dto.Time,
                                                                                               .FileId = dto.FileId, .FileName = dto.FileName,
                                                                                               .ReplyTo = dto.ReplyTo, .ReplySender = dto.ReplySender,
                                                                                               .ReplyText = dto.ReplyText}
                                                                     RaiseEvent MessagesArrived(room, New List(Of ChatMsg) From {m})
                                                                 End Sub)
                ' Same field copy as ReceiveMessage, but reported as a change to an existing
                ' message.
                hub.On(Of String, ChatPushDto)("MessageChanged", Sub(room, dto)
                                                                     Dim m = New ChatMsg With {.Num = dto.Num, .SenderKey = dto.SenderKey, .Sender = dto.Sender,
                                                                                               .Content = dto.Content, .Time = dto.Time,
                                                                                               .FileId = dto.FileId, .FileName = dto.FileName,
                                                                                               .ReplyTo = dto.ReplyTo, .ReplySender = dto.ReplySender,
                                                                                               .ReplyText = dto.ReplyText}
                                                                     RaiseEvent MessageChanged(room, m)
                                                                 End Sub)
                ' The handler binds arguments by position: room, pinned message number, text and
                ' sender.
                hub.On(Of String, Long, String, String)("PinChanged", Sub(room, num, text, sender) RaiseEvent PinChanged(room, num, text, sender))
                hub.On(Of String)("StateChanged", Sub(room) RaiseEvent StateChanged(room))

                ' The token limits only the start. On timeout StartAsync throws, and the Catch
                ' leaves push off even though the handlers stay attached to this hub.
                Using cts As New System.Threading.CancellationTokenSource(TimeSpan.FromSeconds(4))
                    hub.StartAsync(cts.Token).GetAwaiter().GetResult()
                End Using
                ' The flag is set before registering because DoRegister checks it.
                connected = True
                DoRegister()
            Catch
                ' A failure in building or starting the hub lands here.
                connected = False
            End Try
        End Sub

        Public Sub Shutdown() Implements IChatTransport.Shutdown
            Try
                ' Blocks until the hub has stopped. Errors are ignored, so shutdown never throws.
                If hub IsNot Nothing Then hub.StopAsync().GetAwaiter().GetResult()
            Catch
            End Try
        End Sub

        Public Sub JoinRoom(roomId As String) Implements IChatTransport.JoinRoom
            Try
                ' Sends the room with ChatWebApi.MySido and MySchoolName and waits for the reply.
                ' It is skipped while disconnected, and any failure is ignored.
                If connected Then hub.InvokeAsync("JoinRoom", roomId, ChatWebApi.MySido(), ChatWebApi.MySchoolName()).GetAwaiter().GetResult()
            Catch
            End Try
        End Sub

        Public Function LoadRecent(roomId As String) As List(Of ChatMsg) Implements IChatTransport.LoadRecent
            ' Page sizes are fixed: 50 messages for the first load and 100 for each older page in
            ' LoadBefore.
            Return ChatWebApi.LoadRecent(roomId, 50)
        End Function

        Public Function LoadSince(roomId As String, sinceNum As Long) As List(Of ChatMsg) Implements IChatTransport.LoadSince
            Return ChatWebApi.LoadSince(roomId, sinceNum)
        End Function

        Public Function LoadBefore(roomId As String, beforeNum As Long) As List(Of ChatMsg) Implements IChatTransport.LoadBefore
            Return ChatWebApi.LoadBefore(roomId, beforeNum, 100)
        End Function

        ''' <summary>
        ''' The HTTP send stores the message. The hub broadcast needs num above zero, so a Send that
        ''' leaves num at 0, fails, or runs while disconnected skips it.
        ''' </summary>
        Public Function SendText(roomId As String, content As String, replyTo As Long, replySender As String, replyText As String, Optional dept As String = "") As Boolean Implements IChatTransport.SendText
            Dim num As Long = 0
            ' 발송/영속은 HTTP. 이후 허브에 브로드캐스트 요청.
            Dim ok = ChatWebApi.Send(roomId, content, replyTo, replySender, replyText, num, dept, "")
            If ok AndAlso connected AndAlso num > 0 Then
                Try
                    ' Not waited on, so the return value reflects only the HTTP result.
                    hub.InvokeAsync("BroadcastExisting", roomId, ChatWebApi.MySido(), ChatWebApi.MySchoolName(), num)
                Catch
                End Try
            End If
            Return ok
        End Function

        Public Function SendFile(roomId As String, filePath As String, Optional dept As String = "") As String Implements IChatTransport.SendFile
            Dim num As Long = 0
            ' An empty code means success; any other string is returned to the caller unchanged.
            Dim code = ChatWebApi.SendFile(roomId, filePath, num, dept, "")
            If code = "" AndAlso connected AndAlso num > 0 Then
                Try
                    ' Unlike in SendText, this broadcast is waited for before SendFile returns.
                    hub.InvokeAsync("BroadcastExisting", roomId, ChatWebApi.MySido(), ChatWebApi.MySchoolName(), num).GetAwaiter().GetResult()
                Catch
                End Try
            End If
            Return code
        End Function

        Public Sub NotifyChanged(roomId As String, num As Long) Implements IChatTransport.NotifyChanged
            Try
                ' Asks the hub to announce message num in the room, blocking until the hub
                ' answers.
                If connected Then hub.InvokeAsync("NotifyChanged", roomId, ChatWebApi.MySido(), ChatWebApi.MySchoolName(), num).GetAwaiter().GetResult()
            Catch
            End Try
        End Sub

        Public Sub NotifyState(roomId As String) Implements IChatTransport.NotifyState
            Try
                ' Not waited on, unlike NotifyChanged and NotifyPin.
                If connected Then hub.InvokeAsync("NotifyState", roomId, ChatWebApi.MySido(), ChatWebApi.MySchoolName())
            Catch
            End Try
        End Sub

        Public Sub NotifyPin(roomId As String) Implements IChatTransport.NotifyPin
            Try
                If connected Then hub.InvokeAsync("NotifyPin", roomId, ChatWebApi.MySido(), ChatWebApi.MySchoolName()).GetAwaiter().GetResult()
            Catch
            End Try
        End Sub

        Public Function GetUnreadCounts(reads As Dictionary(Of String, Long)) As Dictionary(Of String, Integer) Implements IChatTransport.GetUnreadCounts
            ' Answered over HTTP even while push is active.
            Return ChatWebApi.GetUnreadCounts(reads)
        End Function
    End Class

End Namespace
