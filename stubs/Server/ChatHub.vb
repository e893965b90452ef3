' Stand-in for the chat server's push hub the 002 client reaches (PushTransport, SignalR), which can't be had here:
' a SignalR hub under Kestrel on 127.0.0.1, setting STUB_HUB_PORT (8098), path /chathub; the client's push URL is
' then http://127.0.0.1:8098/chathub. Messages and pins are read from ChatApi's chat_* tables. Any access token passes.
' Groups: sido|school|room for school-side rooms, the room alone for national rooms (dmx_, grpx_, grade_).
Imports Microsoft.AspNetCore.Builder
Imports Microsoft.AspNetCore.Hosting
Imports Microsoft.AspNetCore.SignalR
Imports Microsoft.Extensions.DependencyInjection
Imports Microsoft.Extensions.Logging

Public Class ChatHub
    Inherits Hub

    Public Shared Sub Start(hubPort As Integer)
        Dim builder = WebApplication.CreateBuilder()
        builder.Logging.SetMinimumLevel(LogLevel.Warning)
        builder.WebHost.UseUrls("http://127.0.0.1:" & hubPort)
        builder.Services.AddSignalR()
        Dim app = builder.Build()
        app.MapHub(Of ChatHub)("/chathub")
        ' The host takes over SIGTERM / Ctrl+C; the whole server ends with it, as it did before the hub.
        app.Lifetime.ApplicationStopping.Register(Sub() Environment.Exit(0))
        app.StartAsync().GetAwaiter().GetResult()
        System.Console.WriteLine("chat hub on http://127.0.0.1:" & hubPort & "/chathub")
    End Sub

    ''' <summary>National rooms share scope ""; the rest belong to the sender's sido|school, "|" when both are empty.</summary>
    Friend Shared Function Scope(room As String, sido As String, school As String) As String
        If room.StartsWith("dmx_") OrElse room.StartsWith("grpx_") OrElse room.StartsWith("grade_") Then Return ""
        Return sido & "|" & school
    End Function

    Private Shared Function GroupOf(room As String, sido As String, school As String) As String
        Dim sc = Scope(room, sido, school)
        Return If(sc = "", room, sc & "|" & room)
    End Function

    ''' <summary>Each of the person's sender keys becomes a group of its own.</summary>
    Public Async Function Register(senderKeys As String()) As Task
        For Each k In If(senderKeys, New String() {})
            Await Groups.AddToGroupAsync(Context.ConnectionId, "key:" & k)
        Next
    End Function

    Public Function JoinRoom(room As String, sido As String, school As String) As Task
        Return Groups.AddToGroupAsync(Context.ConnectionId, GroupOf(room, sido, school))
    End Function

    Public Function BroadcastExisting(room As String, sido As String, school As String, num As Long) As Task
        Return SendMessage("ReceiveMessage", room, sido, school, num)
    End Function

    Public Function NotifyChanged(room As String, sido As String, school As String, num As Long) As Task
        Return SendMessage("MessageChanged", room, sido, school, num)
    End Function

    Public Function NotifyState(room As String, sido As String, school As String) As Task
        Return Clients.Group(GroupOf(room, sido, school)).SendAsync("StateChanged", room)
    End Function

    Public Function NotifyPin(room As String, sido As String, school As String) As Task
        Dim num As Long = 0, text = "", sender = ""
        Using cn = OpenDb(), rd = Cmd(cn, "select num, text, sender from chat_pin where scope = @p0 and room = @p1", Scope(room, sido, school), room).ExecuteReader()
            If rd.Read() Then num = rd.GetInt64(0) : text = rd.GetString(1) : sender = rd.GetString(2)
        End Using
        Return Clients.Group(GroupOf(room, sido, school)).SendAsync("PinChanged", room, num, text, sender)
    End Function

    ''' <summary>Stored message num of the room, as the client's ChatPushDto, to the room's group.</summary>
    Private Function SendMessage(method As String, room As String, sido As String, school As String, num As Long) As Task
        Using cn = OpenDb(), rd = Cmd(cn, "select num, sender_key, sender, content, time, file_id, file_name, reply_to, reply_sender, reply_text, deleted " &
                                          "from chat_msg where num = @p0 and room = @p1", num, room).ExecuteReader()
            If Not rd.Read() Then Return Task.CompletedTask
            Dim dto = New With {.num = rd.GetInt64(0), .senderKey = FieldText(rd, 1), .sender = FieldText(rd, 2),
                                .content = If(rd.GetInt32(10) <> 0, "(삭제된 메시지)", FieldText(rd, 3)), .time = FieldText(rd, 4),
                                .fileId = rd.GetInt64(5), .fileName = FieldText(rd, 6), .replyTo = rd.GetInt64(7),
                                .replySender = FieldText(rd, 8), .replyText = FieldText(rd, 9)}
            Return Clients.Group(GroupOf(room, sido, school)).SendAsync(method, room, dto)
        End Using
    End Function
End Class
