Imports System.Threading
Imports DevExpress.WindowsMailClient.Win
Imports DevExpress.WindowsMailClient.Win.Forms
Imports DevExpress.WindowsMailClient.Win.Services

''' <summary>
''' Chat, error reports and the push/polling choice against the stand-in server (stubs/Server: HTTP on STUB_SERVER_PORT,
''' the SignalR hub on STUB_HUB_PORT). Each test talks in a room of its own, so no test sees another's messages.
''' </summary>
Public Class ChatTests
    ''' <summary>
    ''' Registry key that WithPushUrl writes the ServerUrl value under; the transport-choice test
    ''' shows ChatTransportFactory.Create picking PushTransport or PollingTransport from that value.
    ''' </summary>
    Private Const ChatKey As String = "Software\LanleNix\Chat"

    ''' <summary>
    ''' The port comes from STUB_HUB_PORT, or 8098 when the variable is missing. If() falls back
    ''' only on Nothing, so a variable that is set but empty leaves no port in the URL.
    ''' </summary>
    Private Shared ReadOnly HubUrl As String = "http://127.0.0.1:" & If(Environment.GetEnvironmentVariable("STUB_HUB_PORT"), "8098") & "/chathub"

    ''' <summary>Acts as grade 3 class ban (EduEnv points the server settings at the stand-in); gives a fresh room.</summary>
    Private Shared Function Room(ban As Integer) As String
        ' Init runs first so that later sends and reads happen as this grade and class. The unread
        ' and report tests call Room(2) and Room(1) only to switch identity and ignore the
        ' returned name.
        EduEnv.Init(3, ban)
        ' The name is "work_t" plus the first 10 hex digits of a dash-free GUID, 16 characters in
        ' all, so repeated runs don't share a room's history.
        Return "work_t" & Guid.NewGuid().ToString("N").Substring(0, 10)
    End Function

    ''' <summary>Runs body with the chat push URL set to url, then puts the old value back.</summary>
    Private Shared Sub WithPushUrl(url As String, body As Action)
        레지스트리잠시(ChatKey, "ServerUrl", url, body)
    End Sub

    <Fact>
    Public Sub Polling_SentMessagesLoadBackInOrder_AndSinceGivesOnlyNewer()
        Dim rm = Room(1)
        Dim t As New PollingTransport()
        Assert.True(t.SendText(rm, "first", 0, "", ""))
        Assert.True(t.SendText(rm, "second", 0, "", ""))
        ' LoadRecent returns the room's messages oldest first. Both came from one identity, so
        ' each must carry MySenderKey.
        Dim all = t.LoadRecent(rm)
        Assert.Equal({"first", "second"}, all.Select(Function(m) m.Content).ToArray())
        Assert.All(all, Sub(m) Assert.Equal(ChatWebApi.MySenderKey(), m.SenderKey))
        ' Passing the first message's Num returns only "second", so LoadSince leaves out the
        ' message whose Num it is given.
        Assert.Equal({"second"}, t.LoadSince(rm, all(0).Num).Select(Function(m) m.Content).ToArray())
    End Sub

    <Fact>
    Public Sub Push_MessageSentByOneWindowArrivesAtAnotherThroughTheHub()
        Dim rm = Room(1)
        WithPushUrl(HubUrl, Sub()
                                ' Both transports are created inside WithPushUrl, so each is a
                                ' push transport. They act as two separate chat windows.
                                Dim sender = ChatTransportFactory.Create(), receiver = ChatTransportFactory.Create()
                                Dim got As New ManualResetEventSlim(False)
                                ' The handler may run on a hub thread. It sets the event only for
                                ' this room and for a "pushed" message whose Num is positive, so a
                                ' copy without a server number doesn't count.
                                AddHandler receiver.MessagesArrived, Sub(r, list)
                                                                         If r = rm AndAlso list.Any(Function(m) m.Content = "pushed" AndAlso m.Num > 0) Then got.Set()
                                                                     End Sub
                                Try
                                    ' StartUp must run before IsPush is read. True here shows the
                                    ' receiver reached the hub and is not on HTTP.
                                    sender.StartUp() : receiver.StartUp()
                                    Assert.True(receiver.IsPush)
                                    ' The receiver joins before the sender sends; otherwise the
                                    ' push could go out before it is in the room and the wait
                                    ' would time out.
                                    receiver.JoinRoom(rm)
                                    Assert.True(sender.SendText(rm, "pushed", 0, "", ""))
                                    Assert.True(got.Wait(5000), "no push within 5 s")
                                Finally
                                    ' Shutdown is in Finally so both hub connections close even
                                    ' when an assert fails.
                                    sender.Shutdown() : receiver.Shutdown()
                                End Try
                            End Sub)
    End Sub

    <Fact>
    Public Sub Push_MessageWhileScrolledUp_ShowsNewMessageButton_WhoseClickGoesToTheBottom()
        Room(1)
        ' Checks the condition every 50 ms while pumping UI messages, for up to 10 s. On timeout
        ' it returns quietly, and the assert that follows reports the failure.
        Dim until = Sub(ok As Func(Of Boolean))
                        Dim t0 = Date.Now
                        While Not ok() AndAlso (Date.Now - t0).TotalSeconds < 10 : Application.DoEvents() : Thread.Sleep(50) : End While
                    End Sub
        WithPushUrl(HubUrl, Sub()
                                Dim sender = ChatTransportFactory.Create(), f As New ChatForm()
                                Try
                                    sender.StartUp()
                                    ' Twenty messages make the message list taller than the form,
                                    ' so a vertical scrollbar appears and there is room to scroll
                                    ' up.
                                    For i = 1 To 20 : sender.SendText("school", "fill " & i, 0, "", "") : Next
                                    ' PendingRoom is set before Show so the form opens on "school"
                                    ' rather than its default room.
                                    ChatWebApi.PendingRoom = "school"
                                    f.Show()
                                    until(Function() f.messagesFlow.VerticalScroll.Visible)
                                    ' Scrolling to the top stands for a reader looking at older
                                    ' messages. An incoming push should then show the button
                                    ' instead of jumping down.
                                    f.messagesFlow.VerticalScroll.Value = 0
                                    sender.SendText("school", "pushed", 0, "", "")
                                    until(Function() f.newMsgButton.Visible)
                                    Assert.True(f.newMsgButton.Visible, "no new-message button")
                                    ' The click must hide the button and move the scroll value off
                                    ' 0, that is, down to the newest message.
                                    f.newMsgButton.PerformClick()
                                    Assert.False(f.newMsgButton.Visible)
                                    Assert.NotEqual(0, f.messagesFlow.VerticalScroll.Value)
                                Finally
                                    f.Close() : sender.Shutdown()
                                End Try
                            End Sub)
    End Sub

    <Fact>
    Public Sub TransportChoice_PushUrlGivesPush_BlankOrMissingGivesPolling()
        Room(1)
        WithPushUrl(HubUrl, Sub() Assert.IsType(Of PushTransport)(ChatTransportFactory.Create()))
        ' A URL of spaces only counts as blank and gives polling.
        WithPushUrl("   ", Sub() Assert.IsType(Of PollingTransport)(ChatTransportFactory.Create()))
        ' A blank registry value falls back to the code's own URL.
        Dim def = ChatWebApi.ChatServerUrl
        Try
            ChatWebApi.ChatServerUrl = HubUrl
            ' With the registry value empty and ChatServerUrl pointing at the hub, the factory
            ' still gives push, so an empty value falls back to ChatServerUrl.
            WithPushUrl("", Sub() Assert.IsType(Of PushTransport)(ChatTransportFactory.Create()))
        Finally
            ChatWebApi.ChatServerUrl = def
        End Try
        ' A hub that doesn't answer leaves the push transport on HTTP (IsPush False): the form then polls.
        Dim dead As New PushTransport("http://127.0.0.1:9/chathub")
        ' StartUp must return rather than throw when the hub can't be reached, leaving IsPush
        ' False.
        dead.StartUp()
        Assert.False(dead.IsPush)
    End Sub

    <Fact>
    Public Sub Unread_CountsOthersMessagesAfterMyLastRead_NotMyOwn()
        Dim rm = Room(1)
        Dim t As New PollingTransport()
        t.SendText(rm, "a", 0, "", "") : t.SendText(rm, "b", 0, "", "")
        ' The message numbers, in send order, serve as "last read" marks below.
        Dim nums = t.LoadRecent(rm).Select(Function(m) m.Num).ToList()
        ' Seen by their sender, the two messages give 0 even with last-read 0, because a user's
        ' own messages are never counted.
        Assert.Equal(0, t.GetUnreadCounts(New Dictionary(Of String, Long) From {{rm, 0}})(rm))
        ' Only switches identity to class 2. The same transport now counts class 1's messages as
        ' others'.
        Room(2)
        Assert.Equal(2, t.GetUnreadCounts(New Dictionary(Of String, Long) From {{rm, 0}})(rm))
        ' Last-read nums(0) leaves only "b" to count. Only messages after the mark count, so the
        ' mark itself is excluded.
        Assert.Equal(1, t.GetUnreadCounts(New Dictionary(Of String, Long) From {{rm, nums(0)}})(rm))
        t.SendText(rm, "reply", 0, "", "")
        Room(1)
        ' Back as class 1 with the mark at "b", only class 2's "reply" counts, giving 1.
        Assert.Equal(1, t.GetUnreadCounts(New Dictionary(Of String, Long) From {{rm, nums(1)}})(rm))
    End Sub

    <Fact>
    Public Sub SchoolRoom_AnInstallWithNoSchoolReadsOnlyNoSchoolMessages_AndASchoolOnlyItsOwn()
        Dim rm = Room(1)
        Dim t As New PollingTransport()
        t.SendText(rm, "registered", 0, "", "")
        ' Clearing city and school acts as an install with no school. Messages are split by this,
        ' so the earlier "registered" message must disappear.
        AppSettings.gCity = "" : AppSettings.gSchool = ""
        Try
            Assert.Empty(t.LoadRecent(rm))
            t.SendText(rm, "unregistered", 0, "", "")
            Assert.Equal({"unregistered"}, t.LoadRecent(rm).Select(Function(m) m.Content).ToArray())
        Finally
            ' The school is set back in Finally so the last assert and later tests run as a
            ' registered school again.
            AppSettings.gCity = "서울" : AppSettings.gSchool = "테스트초등학교"
        End Try
        ' With the school restored, only "registered" is listed; the message sent without a school
        ' stays hidden.
        Assert.Equal({"registered"}, t.LoadRecent(rm).Select(Function(m) m.Content).ToArray())
    End Sub

    <Fact>
    Public Sub ErrorReport_ShowsInMyReportsOfMyClassOnly_WithTheAnswerAttached()
        Room(1)
        ' An 8-hex-digit suffix makes the text unique, so the body check can't match a report from
        ' an earlier run.
        Dim text = "print fails " & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim num As Long
        ' As ErrorReportForm sends it: kind tag + text, under the class sender key.
        Assert.True(ChatWebApi.Send("suggest", "[오류] " & text, 0L, "", "", num, "", ChatWebApi.MyClassSenderKey()))
        ' The report is found by the Num that Send filled in through its ByRef argument.
        Dim mine = MyReportsForm.내보고가져오기(100).SingleOrDefault(Function(x) x.Num = num)
        Assert.NotNull(mine)
        ' The "[오류] " prefix is split into 갈래 "오류" and a 본문 without the prefix. 답변 is empty until
        ' an answer arrives.
        Assert.Equal("오류", mine.갈래) : Assert.Equal(text, mine.본문) : Assert.Equal("", mine.답변)

        Room(2)
        ' As class 2 the report isn't listed, because it was sent under class 1's class sender
        ' key.
        Assert.DoesNotContain(MyReportsForm.내보고가져오기(100), Function(x) x.Num = num)
        Dim ans As Long
        ' The answer is posted with the report's num as its fourth argument and an empty sender
        ' key.
        ChatWebApi.Send("suggest", "🏢 이지에듀 답변" & vbLf & "fixed next version", num, "", "", ans, "", "")
        Room(1)
        ' Back as class 1, 답변 holds only the text after vbLf; the line before it is not part of
        ' the answer.
        Assert.Equal("fixed next version", MyReportsForm.내보고가져오기(100).Single(Function(x) x.Num = num).답변)
    End Sub

    <Fact>
    Public Sub Poll_WithQuestionAndTwoOptionsTyped_IsSentWithThoseTwoOptionsOnly()
        Room(1)
        Dim q = "poll " & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' Same wait loop as in the push test, but it checks every 100 ms.
        Dim until = Sub(ok As Func(Of Boolean))
                        Dim t0 = Date.Now
                        While Not ok() AndAlso (Date.Now - t0).TotalSeconds < 10 : Application.DoEvents() : Thread.Sleep(100) : End While
                    End Sub
        Dim f As New ChatForm()
        ' Fills the poll dialog as a user would (the three optional boxes left untouched) and presses 만들기.
        Dim fill As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler fill.Tick, Sub()
                                  ' The dialog is the open modal form that is not the chat form.
                                  ' Stopping the timer at once makes the fill happen only once.
                                  Dim dlg = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Modal AndAlso x IsNot f)
                                  If dlg Is Nothing Then Return
                                  fill.Stop()
                                  ' Depends on the TextBox order in the dialog's Controls
                                  ' collection: question first, then the options. Only the first
                                  ' two options are filled.
                                  Dim boxes = dlg.Controls.OfType(Of TextBox)().ToList()   ' the question, then the five options
                                  boxes(0).Text = q : boxes(1).Text = "A" : boxes(2).Text = "B"
                                  dlg.Controls.OfType(Of Button)().Single(Function(b) b.Text = "만들기").PerformClick()
                              End Sub
        Try
            ChatWebApi.PendingRoom = "school"
            f.Show()
            Dim pollBtn = f.inputPanel.Controls.OfType(Of Button)().Single(Function(b) b.Text = "투표")
            ' Waits until the form has loaded its room and shows the poll button.
            until(Function() pollBtn.Visible)
            ' The timer starts before the click because PerformClick doesn't return until the
            ' dialog closes.
            fill.Start()
            pollBtn.PerformClick()
            Dim sent As ChatMsg = Nothing
            until(Function()
                      ' Each check reads the room through a new polling transport. If() lets a
                      ' message with no content be compared as "".
                      sent = New PollingTransport().LoadRecent("school").FirstOrDefault(Function(m) If(m.Content, "").Contains(q))
                      Return sent IsNot Nothing
                  End Function)
            Assert.NotNull(sent)
            ' The content is split on LF. The untouched option boxes add no lines, so there are
            ' exactly five parts.
            Assert.Equal({"[[POLL]]", "anon", q, "A", "B"}, sent.Content.Split(ChrW(10)))
        Finally
            fill.Dispose() : f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub Enter_WhileTheLastSendIsUnderWay_SendsNothingMore()
        Room(1)
        Dim tag = Guid.NewGuid().ToString("N").Substring(0, 8)
        ' OnKeyDown is protected, so it is called through reflection. This runs the form's Enter
        ' handling at once, on this thread.
        Dim 누르기 = GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' Keeps only contents ending in this run's tag, so earlier runs' messages in "school" are
        ' ignored.
        Dim 보낸것 = Function() New PollingTransport().LoadRecent("school").Select(Function(m) If(m.Content, "")).Where(Function(c) c.EndsWith(tag)).ToArray()
        Using 닫개 = 대화닫기()   ' a send that fails shows a notice; closing it lets the test fail instead of waiting
            Dim f As New ChatForm()
            Try
                ChatWebApi.PendingRoom = "school"
                f.Show()
                ' About 2 s of message pumping so the form finishes loading before typing.
                For i = 1 To 40 : Application.DoEvents() : Thread.Sleep(50) : Next
                f.txtInput.Text = "first " & tag
                누르기.Invoke(f.txtInput, {New KeyEventArgs(Keys.Enter)})
                ' The first send's answer re-enables the button on the UI thread, which has not run yet.
                f.txtInput.Text = "again " & tag
                누르기.Invoke(f.txtInput, {New KeyEventArgs(Keys.Enter)})
                Dim t0 = Date.Now
                ' Waits up to 10 s for the first message to appear.
                While 보낸것().Length = 0 AndAlso (Date.Now - t0).TotalSeconds < 10 : Application.DoEvents() : Thread.Sleep(100) : End While
                ' A further second of pumping gives a wrongly sent second message time to show
                ' before the count is checked.
                For i = 1 To 20 : Application.DoEvents() : Thread.Sleep(50) : Next
                ' Exactly the first message must be there; the second Enter, pressed while the
                ' first send was still running, must send nothing.
                Assert.Equal({"first " & tag}, 보낸것())
            Finally
                f.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Pin_TheBarShowsItsOwnRoomsText_WhenAnotherRoomsPinIsFetchedBeforeItIsDrawn()
        ' Room(1)'s fresh name is the second room whose pin competes with the school room's pin.
        Dim other = Room(1)
        Dim 안 = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim f As New ChatForm()
        Try
            Assert.True(ChatWebApi.SetPinnedNotice("school", 1, "school notice", "me"))
            Assert.True(ChatWebApi.SetPinnedNotice(other, 2, "other notice", "you"))
            ChatWebApi.PendingRoom = "school"
            f.Show()
            For i = 1 To 40 : Application.DoEvents() : Thread.Sleep(50) : Next
            ' Both fetches finish before the UI thread draws the school room's result.
            For Each rm In {"school", other}
                ' LoadPinForRoom runs through reflection without pumping. The 1 s sleep lets each
                ' fetch finish, so the school result and then the other room's result both wait in
                ' the queue before the UI thread runs.
                GetType(ChatForm).GetMethod("LoadPinForRoom", 안).Invoke(f, {rm}) : Thread.Sleep(1000)
            Next
            For i = 1 To 10 : Application.DoEvents() : Next
            ' After pumping, the bar must still show the school room's text, so the other room's
            ' late result must not overwrite it.
            Assert.Equal("school notice", GetType(ChatForm).GetField("pinText", 안).GetValue(f))
        Finally
            ' Both pins are cleared so no later test sees them.
            f.Close() : ChatWebApi.ClearPin("school") : ChatWebApi.ClearPin(other)
        End Try
    End Sub

    <Fact>
    Public Sub Push_HubClosedGoesBackToPolling_AndAWakeRestartIsPushAgain()
        Room(1)
        ' As the chat window sleeps (Shutdown) and wakes (Shutdown, StartUp): IsPush picks the poll interval.
        Dim t As New PushTransport(HubUrl)
        Try
            t.StartUp()
            Assert.True(t.IsPush)
            t.Shutdown()
            Dim t0 = Date.Now
            ' IsPush may take a moment to drop after Shutdown, so this waits up to 5 s before the
            ' assert.
            While t.IsPush AndAlso (Date.Now - t0).TotalSeconds < 5 : Thread.Sleep(50) : End While
            Assert.False(t.IsPush)
            ' A second Shutdown on a closed transport must not throw. StartUp then reconnects, and
            ' after a 1 s wait IsPush must be True again.
            t.Shutdown() : t.StartUp()
            Thread.Sleep(1000)
            Assert.True(t.IsPush)
        Finally
            t.Shutdown()
        End Try
    End Sub
End Class
