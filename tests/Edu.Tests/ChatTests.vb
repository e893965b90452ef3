Imports System.Threading
Imports DevExpress.WindowsMailClient.Win
Imports DevExpress.WindowsMailClient.Win.Services

Public Class ChatTests
    <Fact>
    Public Sub Push_SentMessageArrivesThroughTheHub()
        EduEnv.Init(3, 1)
        Dim t = ChatTransportFactory.Create()
        Assert.IsType(Of PushTransport)(t)
        Dim got As New ManualResetEventSlim(False)
        Dim text = "push " & Guid.NewGuid().ToString("N")
        AddHandler t.MessagesArrived, Sub(room, list)
                                          If room = "school" AndAlso list.Any(Function(m) m.Content = text) Then got.Set()
                                      End Sub
        t.StartUp()
        Try
            Assert.True(t.IsPush)
            t.JoinRoom("school")
            Assert.True(t.SendText("school", text, 0, "", ""))
            Assert.True(got.Wait(5000))
        Finally
            t.Shutdown()
        End Try
    End Sub
End Class
